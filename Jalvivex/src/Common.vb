' Holds shared helpers: a modal error dialog, option enums, a form-post client and a design-time
' filter. LoadVars gathers name/value pairs with AddParam, and sendAndLoad posts them as a
' URL-encoded body that starts with a method field. The reply text goes to the target's load,
' which splits it into decoded return pairs that ReadReturn gives back. Calls must run in that
' order: set Method and parameters, call sendAndLoad, then read from the target. A failed request
' leaves the target with empty ResultText and no returns.
Option Explicit On 

Imports System
Imports System.Data
Imports System.Drawing
Imports System.Windows.Forms

Public Module Dialog
    ''' <summary>
    ''' Using disposes the form only after ShowDialog has returned, so the result it returns is
    ''' already read.
    ''' </summary>
    Public Function ShowError(ByVal title As String, ByVal message As String, ByVal details As String) As DialogResult
        Using msgBox As New frmMsgBox()
            msgBox.Title = title
            msgBox.Message = message
            msgBox.Details = details
            Return msgBox.ShowDialog()
        End Using
    End Function
End Module

''' <summary>
''' Numbering starts at 1, so a field left at its default of 0 matches no member.
''' </summary>
Public Enum EventOptions
    Concurrent = 1
    Expression = 2
    Disable = 3
End Enum

Public Enum ActionOptions
    Expression = 1
    Disable = 2
    [Remote_Expression] = 3
End Enum


#Region "Load Variables Object"
''' <summary>
''' Two pairs of parallel arrays are kept, one for outgoing parameters and one for the parsed reply.
''' iParams and iRets hold the last used index and are -1 when empty.
''' </summary>
Class LoadVars
    Private tMethod As String
    Public ResultText As String
    Private ParamName() As String
    Private ParamValue() As String
    Private iParams As Integer = -1
    Private RetName() As String
    Private RetValue() As String
    Private iRets As Integer = -1

    ''' <summary>
    ''' Array.IndexOf matches names case-sensitively. Adding a name that is already present
    ''' overwrites its value and keeps its place in the output.
    ''' </summary>
    Sub AddParam(ByVal name As String, ByVal value As String)
        Dim pLoc As Integer = -1
        If ParamName Is Nothing = False Then
            pLoc = Array.IndexOf(ParamName, name)
        End If
        If pLoc = -1 Then
            iParams += 1
            ReDim Preserve ParamName(iParams)
            ReDim Preserve ParamValue(iParams)
            ParamName(iParams) = name
            ParamValue(iParams) = value
        Else
            'Parameter alredy exist, replace it
            ParamValue(pLoc) = value
        End If
    End Sub

    ''' <summary>
    ''' A missing name raises nothing. returnInfo gets a "500 ..." text instead, which a caller
    ''' can't tell apart from a stored value with the same text.
    ''' </summary>
    Sub ReadParam(ByVal name As String, ByRef returnInfo As String)
        Dim pLoc As Integer = If(ParamName Is Nothing, -1, Array.IndexOf(ParamName, name))
        If pLoc <> -1 Then
            returnInfo = ParamValue(pLoc)
        Else
            returnInfo = "500 Parameter was not found."
        End If
    End Sub

    ''' <summary>
    ''' Name and value are both stored decoded by HexADize. A repeated name only rewrites the value,
    ''' so "a=1&amp;a=2" leaves a as "2".
    ''' </summary>
    Sub AddRets(ByVal name As String, ByVal value As String)
        Dim pLoc As Integer = -1
        If RetName Is Nothing = False Then
            pLoc = Array.IndexOf(RetName, name)
        End If
        If pLoc = -1 Then
            iRets += 1
            ReDim Preserve RetName(iRets)
            ReDim Preserve RetValue(iRets)
            RetName(iRets) = HexADize(name)
            RetValue(iRets) = HexADize(value)
        Else
            'Parameter alredy exist, replace it
            RetValue(pLoc) = HexADize(value)
        End If
    End Sub

    ''' <summary>
    ''' RetName is Nothing until load has run on this object, so read only after a sendAndLoad has
    ''' targeted it.
    ''' </summary>
    Sub ReadReturn(ByVal name As String, ByRef returnInfo As String)
        Dim pLoc As Integer = Array.IndexOf(RetName, name)
        If pLoc <> -1 Then
            returnInfo = RetValue(pLoc)
        Else
            returnInfo = "500 Return parameter was not found."
        End If
    End Sub

    Property Method() As String
        Get
            Return tMethod
        End Get

        Set(ByVal Value As String)
            tMethod = Value
        End Set
    End Property

    ''' <summary>
    ''' targetObject may be this object or another LoadVars. Only its ResultText and returns change,
    ''' and this object's parameters stay as they were.
    ''' </summary>
    Sub sendAndLoad(ByVal url As String, ByVal targetObject As LoadVars)
        Try
            Dim wC As New System.Net.WebClient()
            wC.Headers.Add("Content-Type", "application/x-www-form-urlencoded")
            Dim pString As String = GetParams()
            ' Parameter values go out URL-encoded, so "&" and "=" in a value stay inside it.
            Dim pArray() As Byte = System.Text.Encoding.ASCII.GetBytes(pString)
            Dim Response() As Byte = wC.UploadData(url, "POST", pArray)
            targetObject.ResultText = System.Text.Encoding.ASCII.GetString(Response)
            targetObject.load()
        Catch ex As Exception
            ' On failure the target is still loaded with empty text, so returns from an earlier
            ' call are cleared rather than kept.
            targetObject.ResultText = ""
            targetObject.load()
        End Try
    End Sub

    ''' <summary>
    ''' Here method is the HTTP verb given to UploadData. The Method property is still sent as the
    ''' method field by GetParams.
    ''' </summary>
    Sub sendAndLoad(ByVal url As String, ByVal targetObject As LoadVars, ByVal method As String)
        Try
            Dim wC As New System.Net.WebClient()
            wC.Headers.Add("Content-Type", "application/x-www-form-urlencoded")
            Dim pString As String = GetParams()
            Dim pArray() As Byte = System.Text.Encoding.ASCII.GetBytes(pString)
            Dim Response() As Byte = wC.UploadData(url, method, pArray)
            targetObject.ResultText = System.Text.Encoding.ASCII.GetString(Response)
            targetObject.load()
        Catch ex As Exception
            targetObject.ResultText = ""
            targetObject.load()
        End Try
    End Sub

    Sub load()
        ' iRets restarts at -1 so that AddRets fills index 0 first over the blank one-element
        ' arrays.
        iRets = -1
        ReDim RetName(0)
        ReDim RetValue(0)
        If ResultText.Length = 0 Then Exit Sub
        Dim pPart() As String = ResultText.Split("&"c)
        If pPart.Length = 0 Then Exit Sub
        Dim i As Integer
        For i = 0 To UBound(pPart)
            ' Only the first two pieces are used, so "x=1=2" gives x the value "1". Parts with no
            ' "=" are skipped.
            Dim pPart2() As String = pPart(i).Split("="c)
            If pPart2.Length > 1 Then
                AddRets(pPart2(0), pPart2(1))
            End If
        Next
    End Sub

    Private Function GetParams() As String
        ' With Method "list" and q = "a b", this builds "method=list&q=a+b". Names are not
        ' encoded.
        Dim p As String = "method=" + Method
        Dim i As Integer
        For i = 0 To iParams
            p += "&"
            p += ParamName(i)
            p += "="
            p += System.Net.WebUtility.UrlEncode(ParamValue(i))
        Next
        Return p
    End Function

    ''' <summary>
    ''' Same layout as GetParams, but the values are not encoded, so the text is for reading rather
    ''' than sending.
    ''' </summary>
    Overrides Function ToString() As String
        Dim p As String = "method=" + Method
        Dim i As Integer
        For i = 0 To iParams
            p += "&"
            p += ParamName(i)
            p += "="
            p += ParamValue(i)
        Next
        Return p
    End Function

    ''' <summary>
    ''' Reversing the string lets the loop index be the power. A digit keeps its value and a letter
    ''' counts as its offset from "A" plus 10. For "1F" in base 16, F gives 15 and 1 gives 16, for
    ''' 31.
    ''' </summary>
    Private Function baseN2dec(ByVal value As String, ByVal inBase As Integer)
        Dim strLen, rev, decv As Object
        rev = StrReverse(UCase(value))
        For strLen = 0 To Len(rev) - 1
            Dim chr As Object = Mid(CStr(rev), strLen + 1, 1)
            If (Not IsNumeric(chr)) Then
                decv = decv + ((Asc(chr) - 65) + 10) * (inBase ^ strLen)
            Else
                decv = decv + (inBase ^ strLen) * CInt(chr)
            End If
        Next
        Return decv
    End Function

    ''' <summary>
    ''' "+" turns into a space before decoding, so "%2B" ends up as "+". Each "%" with two
    ''' characters after it becomes the character of that hex code, as in "a%41b" giving "aAb". A
    ''' "%" in the last two places stays.
    ''' </summary>
    Private Function HexADize(ByVal value As String) As String
        Dim i As Integer = 0
        Dim temp, part1, part2 As String
        Dim pNew As String = value
        pNew = pNew.Replace("+", " ")
        Do While i <= pNew.Length - 3
            i = pNew.IndexOf("%", i)
            If i = -1 Or i > pNew.Length - 3 Then Exit Do
            temp = pNew.Substring(i, 3).Replace("%", "")
            part1 = pNew.Substring(i + 3)
            part2 = pNew.Substring(0, i)
            pNew = part2 + Chr(CInt(baseN2dec(temp, 16))) + part1
            ' The search goes on after the decoded character, so each escape is decoded once and
            ' "%2541" gives "%41".
            i += 1
        Loop
        Return pNew
    End Function
End Class
#End Region

#Region "Design-Time Support"
''' <summary>
''' Strips the listed names from the dictionaries the designer builds its Properties window and
''' event list from, then hands the rest to the base class.
''' </summary>
Class WACIDesigner
    Inherits System.Windows.Forms.Design.ControlDesigner

    Protected Overrides Sub PreFilterProperties(ByVal properties As System.Collections.IDictionary)

        With properties
            Dim prop As String
            For Each prop In New String() { _
                  "AccessibleDescription", "AccessibleName", _
                  "AccessibleRole", "AllowDrop", "AutoScroll", _
                  "AutoScrollMargin", "AutoScrollMinSize", _
                  "BackgroundImage", "CausesValidation", "Enabled", _
                  "ImeMode", "Locked", "Modifiers", "RightToLeft", _
                  "TabStop", "Tag"}

                ' IDictionary.Remove leaves the dictionary unchanged for a missing key, so names a
                ' control lacks do no harm.
                .Remove(prop)
            Next
        End With

        MyBase.PreFilterProperties(properties)

    End Sub

    Protected Overrides Sub PreFilterEvents(ByVal events As System.Collections.IDictionary)

        With events
            Dim typedevent As String

            For Each typedevent In New String() { _
                  "BackColorChanged", "BackgroundImageChanged", _
                  "BindingContextChanged", "CausesValidationChanged", _
                  "ChangeUICues", "ControlAdded", "ControlRemoved", _
                  "DragDrop", "DragEnter", "DragLeave", "DragOver", _
                  "EnabledChanged", "Enter", "FontChanged", "GotFocus", _
                  "ImeModeChanged", "Invalidated", "KeyDown", "KeyPress", _
                  "KeyUp", "Layout", "Leave", "Load", "LostFocus", _
                  "QueryAccessibilityHelp", "QueryContinueDrag", _
                  "RightToLeftChanged", "StyleChanged", _
                  "SystemColorsChanged", "TabIndexChanged", _
                  "TabStopChanged", "Validated", "Validating"}

                .Remove(typedevent)
            Next
        End With

        MyBase.PreFilterEvents(events)

    End Sub

End Class
#End Region

''' <summary>
''' Descending is 0, so an unset SortDirection means descending.
''' </summary>
Public Enum SortDirection
    Ascending = 1
    Descending = 0
End Enum
