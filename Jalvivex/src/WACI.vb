' Wraps a networked controller's remote procedure interface in a Windows Forms control that draws
' an image, the configured address and a green or red status dot. Fifteen nested wrapper classes
' each cover one feature area: errors, general, network, serial, relays, digital and analog ports,
' IR, event manager, events, actions, variables, logs, telnet and buzzer. Each wrapper call builds
' a LoadVars request with a remote method name and Param1..ParamN strings, sends it to /RPC at the
' stored address, and reads back a status field plus response1, or response1, response2 and onward
' for list calls. A status of "0" makes a wrapper raise its own Error event with an ErrorArgs, and
' a handler in WACI re-raises it as WACI.Error, so a host subscribes in one place. Loading the
' control or setting IPAddress runs a probe that sets the connected flag, rebuilds all wrappers
' against the current address and raises Connected when the probe succeeded.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design

''' <summary>
''' ToolboxItem(True) lists the control in the designer toolbox, Designer routes design-time
''' behaviour to WACIDesigner, and DefaultEvent("Connected") makes a double-click in the designer
''' generate a Connected handler instead of one for an inherited event.
''' </summary>
<ToolboxItem(True), Designer(GetType(WACIDesigner)), ToolboxBitmap(GetType(WACI)), DefaultEvent("Connected")> _
Public Class WACI

    ''' <summary>
    ''' Single reporting channel for remote faults. WACI's own CheckError raises it from the
    ''' connection probe, and each wrapper handler further down forwards its wrapper's Error here
    ''' with Me as sender. In every case the argument is an ErrorArgs built by some CheckError, so
    ''' handlers can cast e to read its fields.
    ''' </summary>
    Public Event [Error](ByVal sender As Object, ByVal e As ErrorArgs)
    ''' <summary>
    ''' Raised only from InitializeSubClasses, and only when the probe returned True. A failed probe
    ''' does not raise it, and no event reports a change from connected to disconnected; the dot
    ''' colour is the only visible sign.
    ''' </summary>
    Public Event Connected(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' These parameterless Shadows declarations hide the inherited control events of the same names
    ''' from code typed as WACI, and EditorBrowsableState.Never keeps them out of IntelliSense
    ''' member lists, leaving Error and Connected as the events a host is offered.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event BackColorChanged()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event BackgroundImageChanged()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event BindingContextChanged()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event CausesValidationChanged()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event ChangeUICues()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event ControlAdded()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event ControlRemoved()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event DragDrop()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event DragEnter()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event DragLeave()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event DragOver()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event EnabledChanged()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event FontChanged()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event GotFocus()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event ImeModeChanged()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event Invalidated()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event Resize()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event Layout()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event Leave()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event LostFocus()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event QueryAccessibilityHelp()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event QueryContinueDrag()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event RightToLeftChanged()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event SizeChanged()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event StyleChanged()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event SystemColorsChanged()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event TabIndexChanged()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event TabStopChanged()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event Validated()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event Validating()
    <EditorBrowsable(EditorBrowsableState.Never)> Public Shadows Event Enter()

#Region " Custom Tools "

    ''' <summary>
    ''' Carries one remote fault from a CheckError to the Error handlers: the numeric fault code,
    ''' the name of the remote method that failed, and the first and second response texts of the
    ''' fault reply.
    ''' </summary>
    Public Class ErrorArgs
        Inherits EventArgs
        ''' <summary>
        ''' Parsed from the reply's faultCode field; Message and Description hold response1 and
        ''' response2 of that same fault reply, not of a successful call.
        ''' </summary>
        Public ErrorCode As Int32
        Public Method As String
        Public Message As String
        Public Description As String

        ''' <summary>
        ''' Arguments arrive in the order every CheckError reads them: faultCode text, method name,
        ''' response1, response2. For a Relay_On fault reply with faultCode "7", response1 "msg" and
        ''' response2 "detail", ErrorCode becomes 7, Method "Relay_On", Message "msg" and
        ''' Description "detail".
        ''' </summary>
        Public Sub New(ByVal fCode As String, ByVal sourceMethod As String, ByVal general As String, ByVal xtnd As String)
            ' CType parses the text as a whole number, so "7" gives 7. Text that is not numeric
            ' makes this conversion throw InvalidCastException inside CheckError, and then the
            ' Error event is not raised for that fault.
            ErrorCode = CType(fCode, Int32)
            Method = sourceMethod
            Message = general
            Description = xtnd
        End Sub
    End Class

    ''' <summary>
    ''' WithEvents is what lets the Handles clauses in the error handler region attach to each
    ''' wrapper's Error event. InitializeSubClasses assigns new instances, and on each assignment VB
    ''' detaches those handlers from the old object and attaches them to the new one.
    ''' Browsable(False) keeps the fields off the property grid. A caller that kept a reference to
    ''' an earlier wrapper still sends to that wrapper's address.
    ''' </summary>
    <Browsable(False)> Public WithEvents Errors As Error_Class
    <Browsable(False)> Public WithEvents General As General_Class
    <Browsable(False)> Public WithEvents Network As Network_Class
    <Browsable(False)> Public WithEvents Serial As Serials_Class
    <Browsable(False)> Public WithEvents Relay As Relay_Class
    <Browsable(False)> Public WithEvents DIO As DIO_Class
    <Browsable(False)> Public WithEvents AD As AD_Class
    <Browsable(False)> Public WithEvents IR As IR_Class
    <Browsable(False)> Public WithEvents Event_Manager As EventMgr_Class
    <Browsable(False)> Public WithEvents Events As Events_Class
    <Browsable(False)> Public WithEvents Actions As Action_Class
    <Browsable(False)> Public WithEvents Variables As Variable_Class
    <Browsable(False)> Public WithEvents Logs As Log_Class
    <Browsable(False)> Public WithEvents Telnet As Telnet_Class
    <Browsable(False)> Public WithEvents Buzzer As Buzzer_Class
#End Region

#Region " Variables "
    Private mIP As String = "10.10.10.10"
    ''' <summary>
    ''' Only stored and repainted; no request URL is built from it, so requests go to mIP whatever
    ''' this holds.
    ''' </summary>
    Private mHost As String = ""
    ''' <summary>
    ''' Result of the most recent Status() probe. OnPaint draws the dot green when True and red when
    ''' False; it starts False, so the dot is red until a probe succeeds.
    ''' </summary>
    Private bStatus As Boolean = False
    ''' <summary>
    ''' When True, OnPaint centres the address text and its dot as one block across the width; when
    ''' False they start at the left edge.
    ''' </summary>
    Private bCenterStatus As Boolean = True
    ''' <summary>
    ''' Controls whether OnPaint draws the image above the address; when False the address is drawn
    ''' at the top of the control.
    ''' </summary>
    Private mShowIm As Boolean = True
#End Region

    ''' <summary>
    ''' InitializeComponent creates the designer members, among them lilWaci, whose Image OnPaint
    ''' draws. The wrapper fields are not created here; they stay Nothing until Load or an IPAddress
    ''' assignment runs InitializeSubClasses.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " Properties "

    ''' <summary>
    ''' Every assignment, even of the same value, runs InitializeSubClasses, which means one probe
    ''' request to the new address followed by fifteen new wrappers, and then a repaint.
    ''' DefaultValue lets the designer skip serializing the property while it still holds the
    ''' default text.
    ''' </summary>
    <Description("The IP Address of the WACI."), DefaultValue("10.10.10.10")> Public Property IPAddress() As String
        Get
            Return mIP
        End Get
        Set(ByVal Value As String)
            ' The field must change before InitializeSubClasses because Status and every wrapper
            ' constructor read mIP; in the other order the probe and the wrappers would use the
            ' previous address.
            mIP = Value
            InitializeSubClasses()
            ' Repaint because both the drawn address text and the dot colour from the new probe
            ' may have changed.
            MyBase.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Assignment stores the text and repaints, but nothing else reads mHost, so it has no effect
    ''' on where requests are sent.
    ''' </summary>
    <Description("The Hostname of the WACI - not yet implemented.")> Public Property Hostname() As String
        Get
            Return mHost
        End Get
        Set(ByVal Value As String)
            ' Stored without checking; any string, including an empty one, is accepted.
            mHost = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' OnPaint derives the whole layout from this flag: with the image the text sits under it,
    ''' without it the text starts at the top, so a change must repaint.
    ''' </summary>
    <Description("Show the Waci Image or not.")> Public Property ShowImage() As Boolean
        Get
            Return mShowIm
        End Get
        Set(ByVal Value As Boolean)
            mShowIm = Value
            Me.Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' A change repaints so OnPaint recomputes TextLeft; the centring arithmetic is worked through
    ''' in OnPaint.
    ''' </summary>
    <Description("Determines whether to center the text/indicator.")> Public Property CenterStatus() As Boolean
        Get
            Return bCenterStatus
        End Get
        Set(ByVal Value As Boolean)
            bCenterStatus = Value
            Me.Invalidate()
        End Set
    End Property

#End Region

#Region " Functions "
    ''' <summary>
    ''' Probes reachability by calling the unit's Net_GetIPAddress method. It returns True only when
    ''' CheckError accepts the reply and response1 is present. A reply with status "0" returns False
    ''' and also raises Error through CheckError. The request is sent with an explicit "POST", while
    ''' most wrapper calls use the two-argument sendAndLoad.
    ''' </summary>
    Public Function Status() As Boolean
        Dim Tmp As LoadVars = New LoadVars()
        Dim Response As String
        Tmp.Method = "Net_GetIPAddress"
        ' The request object is also the reply target, so CheckError can read the method name from
        ' it with the one-argument form.
        Tmp.sendAndLoad("http://" & mIP & "/RPC", Tmp, "POST")
        If CheckError(Tmp) Then
            Tmp.ReadReturn("response1", Response)
            ' The code treats this exact text as the value of an absent field; the list readers in
            ' the wrappers use the same text as their end marker.
            If Response <> "500 Return parameter was not found." Then
                Return True
            End If
        End If
        Return False

    End Function

    ''' <summary>
    ''' Only the status text "0" counts as failure; any other value lets the caller go on to read
    ''' its response fields. On failure it collects faultCode, response1 and response2, takes the
    ''' method name from the request itself, raises Error with Me as sender and returns False.
    ''' </summary>
    Private Function CheckError(ByVal x As LoadVars) As Boolean
        Dim Status As String
        'Check for Error
        x.ReadReturn("status", Status)
        If Status = "0" Then
            Dim faultcode As String
            Dim errorCode As String
            Dim extended As String
            x.ReadReturn("faultCode", faultcode)
            x.ReadReturn("response1", errorCode)
            x.ReadReturn("response2", extended)
            Dim er As ErrorArgs = New ErrorArgs(faultcode, x.Method, errorCode, extended)
            RaiseEvent [Error](Me, er)
            Return False
        End If
        Return True
    End Function

#End Region

#Region " Drawing Code "
    ''' <summary>
    ''' Straight-line distance between two points, rounded to the nearest integer by CType: (0,0) to
    ''' (3,4) gives Sqrt(9 + 16) = 5, and (0,0) to (1,1) gives Sqrt(2), about 1.414, which becomes
    ''' 1.
    ''' </summary>
    Private Function Distance(ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer) As Integer
        Return CType(System.Math.Sqrt((X1 - X2) ^ 2 + (Y1 - Y2) ^ 2), Integer)
    End Function

    ''' <summary>
    ''' Every position in OnPaint is derived from Width and Height, so a resize must force a repaint
    ''' or the image, text and dot would keep their old coordinates.
    ''' </summary>
    Private Sub WACI_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Paints from the current size: the image fills the height above one text line and is centred,
    ''' the address sits under it, and a dot 65% of the text height follows the address on the same
    ''' row. With Height 100, Width 200, a 20-pixel text line and a 70-pixel-wide address, the steps
    ''' below give the worked numbers.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal pe As PaintEventArgs)
        Dim Brush As Brush
        MyBase.OnPaint(pe)
        Dim g As Graphics = pe.Graphics
        Dim TextHeight As Single
        Dim textTop As Int32 = 0
        ' This ForeColor brush draws the text and is disposed before a second brush is made for
        ' the dot, so only one brush is alive at a time.
        Brush = New System.Drawing.SolidBrush(Me.ForeColor)

        ' Both sizes are measured at the full font. TextWidth keeps that value, so the dot is
        ' placed right after the drawn text, while TextHeight is scaled down later for the dot.
        Dim TextWidth As Single = g.MeasureString(mIP, Font).Width
        TextHeight = g.MeasureString(mIP, Font).Height
        Dim TextLeft As Int32
        If Me.ShowImage Then
            ' InitializeComponent never adds lilWaci to Controls, so the image appears only
            ' through the DrawImage call below.
            ' The image gets all the height left above one line of text.
            Dim TotalHeight As Single = Me.Height - TextHeight
            ' Image height is the control height minus one text line, and its width is fixed at
            ' 0.9074 of that height: Height 100 and a 20-pixel line give an image 80 high and
            ' about 72.6 wide.
            Dim ImageWidth As Single = TotalHeight * 0.9074
            ' The image is centred across the control width.
            Dim ImageLeft As Int32 = CType((Me.Width / 2), Int32) - CType((ImageWidth / 2), Int32)
            ' DrawImage scales lilWaci's image into this rectangle whatever the image's own pixel
            ' size.
            g.DrawImage(lilWaci.Image, ImageLeft, textTop, ImageWidth, TotalHeight)
            ' Text starts directly under the image, at y = 80 in the example; without the image
            ' textTop stays 0.
            textTop = CType(TotalHeight, Int32)
        End If
        ' From here TextHeight is the dot diameter, not the text height: 20 becomes 13.
        TextHeight = CType((TextHeight * 0.65), Single)
        TextLeft = 0
        ' Text and dot are centred together: with Width 200, TextWidth 70 and dot 13, (70 + 13) /
        ' 2 = 41.5, which CType rounds half to even to 42, so TextLeft = 100 - 42 = 58. With
        ' CenterStatus False the text starts at 0.
        If bCenterStatus Then TextLeft = CType((Me.Width / 2), Int32) - CType(((TextWidth + TextHeight) / 2), Int32)
        g.DrawString(mIP, Font, Brush, TextLeft, textTop)
        Brush.Dispose()

        ' The colour reflects only the last probe; it changes only after the next Load or
        ' IPAddress assignment, not when later wrapper calls fail.
        If bStatus Then
            Brush = New SolidBrush(System.Drawing.Color.Green)
        Else
            Brush = New SolidBrush(System.Drawing.Color.Red)
        End If
        ' In the example the dot is drawn at x = 70 + 58 = 128 and y = 80 + 2 = 82, 13 pixels
        ' across; the 2-pixel offset lowers it into the text row.
        g.FillEllipse(Brush, TextWidth + TextLeft, textTop + 2, TextHeight, TextHeight)
        Brush.Dispose()
    End Sub
#End Region

#Region " Subclass Constructor code "

    ''' <summary>
    ''' Unless IPAddress was assigned earlier, this handler is where the wrappers first come into
    ''' existence, so wrapper calls made before the control loads meet Nothing fields.
    ''' </summary>
    Protected Sub WACI_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        InitializeSubClasses()
    End Sub

    ''' <summary>
    ''' Probes the box first, then replaces every wrapper so all of them point at the current mIP,
    ''' and raises Connected, with the wrappers in place, when the probe succeeded.
    ''' Replacing them discards anything the old wrappers held, including the reused serial, IR, DIO
    ''' and event request objects.
    ''' </summary>
    Private Sub InitializeSubClasses()
        ' Status runs while the old wrappers are still attached, and a fault it finds is raised
        ' directly by WACI, not through a wrapper. Each assignment below goes through WithEvents,
        ' so the Handles clauses move to the new instance and error forwarding carries on.
        bStatus = Status()
        Errors = New Error_Class(mIP)
        General = New General_Class(mIP)
        Network = New Network_Class(mIP)
        Serial = New Serials_Class(mIP)
        Relay = New Relay_Class(mIP)
        DIO = New DIO_Class(mIP)
        AD = New AD_Class(mIP)
        IR = New IR_Class(mIP)
        Event_Manager = New EventMgr_Class(mIP)
        Events = New Events_Class(mIP)
        Actions = New Action_Class(mIP)
        Variables = New Variable_Class(mIP)
        Logs = New Log_Class(mIP)
        Telnet = New Telnet_Class(mIP)
        Buzzer = New Buzzer_Class(mIP)
        ' The wrappers are built whether or not the probe succeeded, so calls on them are possible
        ' in both cases; only this event depends on the probe result.
        If bStatus Then RaiseEvent Connected(Me, EventArgs.Empty)
    End Sub
#End Region

#Region " Error Handlers "


    ''' <summary>
    ''' Each of the fifteen handlers in this region forwards one wrapper's Error to WACI.Error with
    ''' Me as sender. The e passed on is the ErrorArgs built by that wrapper's CheckError, so host
    ''' handlers can read ErrorCode, Method, Message and Description from it.
    ''' </summary>
    Private Sub EC_Errors(ByVal e As System.EventArgs) Handles Errors.Error
        RaiseEvent [Error](Me, e)
    End Sub

    Private Sub Gen_Errors(ByVal e As System.EventArgs) Handles General.Error
        RaiseEvent [Error](Me, e)
    End Sub


    Private Sub Net_Errors(ByVal e As System.EventArgs) Handles Network.Error
        RaiseEvent [Error](Me, e)
    End Sub


    Private Sub Ser_Errors(ByVal e As System.EventArgs) Handles Serial.Error
        RaiseEvent [Error](Me, e)
    End Sub


    Private Sub Rel_Errors(ByVal e As System.EventArgs) Handles Relay.Error
        RaiseEvent [Error](Me, e)
    End Sub


    Private Sub DIO_Error(ByVal e As System.EventArgs) Handles DIO.Error
        RaiseEvent [Error](Me, e)
    End Sub


    Private Sub AD_Error(ByVal e As System.EventArgs) Handles AD.Error
        RaiseEvent [Error](Me, e)
    End Sub


    Private Sub IR_Error(ByVal e As System.EventArgs) Handles IR.Error
        RaiseEvent [Error](Me, e)
    End Sub


    Private Sub EvM_Error(ByVal e As System.EventArgs) Handles Event_Manager.Error
        RaiseEvent [Error](Me, e)
    End Sub


    Private Sub Evn_Error(ByVal e As System.EventArgs) Handles Events.Error
        RaiseEvent [Error](Me, e)
    End Sub


    Private Sub Act_Error(ByVal e As System.EventArgs) Handles Actions.Error
        RaiseEvent [Error](Me, e)
    End Sub


    Private Sub Var_Error(ByVal e As System.EventArgs) Handles Variables.Error
        RaiseEvent [Error](Me, e)
    End Sub


    Private Sub Log_Error(ByVal e As System.EventArgs) Handles Logs.Error
        RaiseEvent [Error](Me, e)
    End Sub


    Private Sub Tel_Error(ByVal e As System.EventArgs) Handles Telnet.Error
        RaiseEvent [Error](Me, e)
    End Sub


    Private Sub Buz_Error(ByVal e As System.EventArgs) Handles Buzzer.Error
        RaiseEvent [Error](Me, e)
    End Sub

#End Region

#Region " Subclasses "

#Region " Parent Class Tools "

    ''' <summary>
    ''' Reads the unit's record of its last error as a code, a short text and an extended text. Like
    ''' every wrapper it keeps only the address given to its constructor, so reaching another
    ''' address means creating a new instance.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> Public Class Error_Class
        Public Event [Error](ByVal e As System.EventArgs)
        Private IP As String

        Public Sub New(ByVal ipAddress As String)
            IP = ipAddress
        End Sub

#Region " Utility Methods "
        ''' <summary>
        ''' Calls GetLastErrorCode and parses response1 as Int64; -1 is returned when CheckError
        ''' rejects the reply, after Error has been raised.
        ''' </summary>
        Public Function GetLastErrorCode() As Int64
            Dim Tmp As LoadVars = New LoadVars()
            Dim Response As String
            Tmp.Method = "GetLastErrorCode"
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Returns response1 unchanged; "" comes back when CheckError rejects the reply.
        ''' </summary>
        Public Function GetLastErrorString() As String
            Dim Tmp As LoadVars = New LoadVars()
            Dim Response As String
            Tmp.Method = "GetLastErrorString"
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Same pattern with GetLastExtendedErrorString; here the extended text arrives in
        ''' response1, while fault replies carry their extended text in response2.
        ''' </summary>
        Public Function GetLastExtendedErrorString() As String
            Dim Tmp As LoadVars = New LoadVars()
            Dim Response As String
            Tmp.Method = "GetLastExtendedErrorString"
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""
        End Function

#End Region

#Region " Private Functions "

        ''' <summary>
        ''' Same status rule as WACI.CheckError, but raises this wrapper's Error without a sender;
        ''' the forwarding handler in WACI supplies Me. This form suits calls whose reply was loaded
        ''' into the request object, so x.Method names the call.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, x.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Form for calls whose reply lands in a separate LoadVars: status and fault fields come
        ''' from x, the reply, while the method name comes from source, the request, because only
        ''' the request had Method set.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars, ByVal source As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, source.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Unit-wide calls: full state list, machine type, firmware version, password check, the unit's
    ''' clock and a remote sleep; each builds a fresh LoadVars per call.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> Public Class General_Class
        Public Event [Error](ByVal e As System.EventArgs)
        Private IP As String

        Public Sub New(ByVal ipAddress As String)
            MyBase.New()
            IP = ipAddress
        End Sub

#Region " Utility Methods "
        ''' <summary>
        ''' Collects response1, response2 and onward into an array until the absent-field marker
        ''' comes back. With fields "a" and "b" the loop runs twice and returns a two-element array
        ''' at indexes 0 and 1. With no fields, or when CheckError rejects the reply, retValue was
        ''' never allocated and the result is Nothing rather than an empty array.
        ''' </summary>
        Public Function AllState_Get() As Object()
            Dim x As Integer
            x = -1
            Dim retValue() As Object
            Dim Tmp As LoadVars = New LoadVars()
            Dim response As String
            Tmp.Method = "AllState_Get"
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Dim y As Integer
                y = 1
                Tmp.ReadReturn("response" & CStr(y), response)
                ' The loop ends only on the marker text, so a reply field whose value happened to
                ' equal that text would end the list early.
                Do While response <> "500 Return parameter was not found."
                    x += 1
                    ' ReDim Preserve grows the array by one element per pass and keeps earlier
                    ' entries, so index x always holds field response(x + 1).
                    ReDim Preserve retValue(x)
                    retValue(x) = response
                    y += 1
                    Tmp.ReadReturn("response" & CStr(y), response)
                Loop
                Return retValue
            End If
            Return retValue
        End Function

        ''' <summary>
        ''' Machine type parsed from response1 as Int64; -1 when CheckError rejects the reply.
        ''' </summary>
        Public Function GetMachineType() As Int64
            Dim tmp As LoadVars = New LoadVars
            Dim Response As String
            tmp.Method = "GetMachineType"
            tmp.sendAndLoad("http://" & IP & "/RPC", tmp)
            If CheckError(tmp) Then
                tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Sent with an explicit "POST"; returns the firmware text from response1, or "" when
        ''' rejected.
        ''' </summary>
        Public Function GetFirmwareVersion() As String
            Dim tmp As LoadVars = New LoadVars
            Dim Response As String
            tmp.Method = "GetFirmwareVersion"
            tmp.sendAndLoad("http://" & IP & "/RPC", tmp, "POST")
            If CheckError(tmp) Then
                tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""
        End Function

        ''' <summary>
        ''' The password goes in Param1 as given. CType(String, Boolean) accepts "True" or "False"
        ''' in any case, or numeric text where "0" is False and any other number True; other text
        ''' throws InvalidCastException. False also comes back when the reply is rejected.
        ''' </summary>
        Public Function ValidatePassword(ByVal password As String) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "ValidatePassword"
            Tmp.AddParam("Param1", password)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Reads the unit's clock through Time_GetDate and builds a DateTime from the
        ''' comma-separated fields of response1.
        ''' </summary>
        Public Function GetDate() As DateTime
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Dim ret As DateTime
            Tmp.Method = "Time_GetDate"
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                ' response1 must hold seven comma-separated integers in the constructor's order:
                ' year, month, day, hour, minute, second, millisecond. Fewer than seven fields
                ' raise IndexOutOfRangeException, and out-of-range values raise
                ' ArgumentOutOfRangeException from the constructor.
                Dim Fields() As String = Response.Split(","c)
                ret = New DateTime(CType(Fields(0), Integer), CType(Fields(1), Integer), CType(Fields(2), Integer), CType(Fields(3), Integer), CType(Fields(4), Integer), CType(Fields(5), Integer), CType(Fields(6), Integer))
                Return ret
            End If
            ' Nothing for a DateTime is its default value, so a rejected reply returns
            ' DateTime.MinValue, not a null reference.
            Return Nothing
        End Function

        '============================================
        'Pause for the given amount of milliseconds. 
        'This method will cause the current calling thread to sleep. 
        '============================================
        Public Function Sleep(ByVal milliseconds As Integer) As Boolean
            ' The wait time goes in Param1 as decimal text, so 250 is sent as "250"; the result is
            ' response1 converted to Boolean, or False when rejected.
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "Time_Sleep"
            Tmp.AddParam("Param1", CType(milliseconds, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

#End Region

#Region " Private Functions "

        ''' <summary>
        ''' Same status rule as the other wrappers; the method name comes from x, which here is both
        ''' request and reply.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, x.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Two-argument form: fault fields from the reply x, method name from the request source.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars, ByVal source As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, source.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function

#End Region

    End Class


    ''' <summary>
    ''' Network queries and outbound requests made by the unit: card count, addresses and masks,
    ''' HTML posts and mail. Every call builds a fresh LoadVars.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> Public Class Network_Class
        Public Event [Error](ByVal e As System.EventArgs)
        Private IP As String

        Public Sub New(ByVal ipAddress As String)
            MyBase.New()
            IP = ipAddress
        End Sub

#Region " Network Utility Methods "

        ''' <summary>
        ''' Card count parsed as Int64, -1 when rejected. The Ex methods below send whatever card
        ''' number they are given, without comparing it with this count.
        ''' </summary>
        Public Function GetNetCardCount() As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "Net_GetNetCardCount"
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Same remote method that Status() uses as a probe, but this returns the address text
        ''' itself, or "" when rejected.
        ''' </summary>
        Public Function GetIPAddress() As String
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "Net_GetIPAddress"
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""
        End Function

        ''' <summary>
        ''' The card number goes in Param1 as decimal text; the address for that card comes back in
        ''' response1.
        ''' </summary>
        Public Function GetIpAddressEX(ByVal NetCard As Int64) As String
            Dim Tmp As LoadVars = New LoadVars()
            Dim Response As String
            Tmp.Method = "Net_GetIPAddressEx"
            Tmp.AddParam("Param1", CType(NetCard, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Mask text from response1, "" when rejected.
        ''' </summary>
        Public Function GetSubnetMask() As String
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "Net_GetSubnetMask"
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Card-specific variant: the card number goes in Param1 and the mask for that card comes
        ''' back in response1.
        ''' </summary>
        Public Function GetSubnetMaskEX(ByVal NetCard As Int64) As String
            Dim Tmp As LoadVars = New LoadVars()
            Dim Response As String
            Tmp.Method = "Net_GetSubnetMaskEx"
            Tmp.AddParam("Param1", CType(NetCard, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Url and PostData travel as Param1 and Param2 of Net_PostHtmlData; the unit's response1
        ''' text is returned, or "" when rejected.
        ''' </summary>
        Public Function PostHtmlData(ByVal Url As String, ByVal PostData As String) As String
            Dim Tmp As LoadVars = New LoadVars()
            Dim Response As String
            Tmp.Method = "Net_PostHtmlData"
            Tmp.AddParam("Param1", Url)
            Tmp.AddParam("Param2", PostData)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Declared As Object, but both paths return a String: response1 or "". IsExpression goes
        ''' out in Param3 as "1" or "0", and Timeout in Param5 as decimal text.
        ''' </summary>
        Public Function PostHtmlDataEx(ByVal NetCard As Int64, ByVal Url As String, ByVal IsExpression As Boolean, ByVal PostData As String, ByVal Timeout As Int64) As Object
            Dim Tmp As LoadVars = New LoadVars()
            Dim Response As String
            Tmp.Method = "Net_PostHtmlDataEx"
            Tmp.AddParam("Param1", CType(NetCard, String))
            Tmp.AddParam("Param2", Url)
            If IsExpression Then
                Tmp.AddParam("Param3", "1")
            Else
                Tmp.AddParam("Param3", "0")
            End If
            Tmp.AddParam("Param4", PostData)
            Tmp.AddParam("Param5", CType(Timeout, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""
        End Function

        ''' <summary>
        ''' The six fields go out as Param1..Param6 in the order sender, mailto, cc, bcc, subject,
        ''' body; response1 is parsed as Int64, and -1 comes back when rejected.
        ''' </summary>
        Public Function SendMail(ByVal sender As String, ByVal mailto As String, ByVal cc As String, ByVal bcc As String, ByVal subject As String, ByVal body As String) As Int64
            Dim Tmp As LoadVars = New LoadVars()
            Dim Response As String
            Tmp.Method = "Net_SendMail"
            Tmp.AddParam("Param1", sender)
            Tmp.AddParam("Param2", mailto)
            Tmp.AddParam("Param3", cc)
            Tmp.AddParam("Param4", bcc)
            Tmp.AddParam("Param5", subject)
            Tmp.AddParam("Param6", body)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' The card number comes first, and error_return_path, receipt_return and comment sit
        ''' between bcc and subject, so the numbering shifts against SendMail: subject is Param9,
        ''' the expression flag Param10 as "1" or "0", and body Param11.
        ''' </summary>
        Public Function SendMailEx(ByVal NetCard As Int64, ByVal sender As String, ByVal mailto As String, ByVal cc As String, _
ByVal bcc As String, ByVal error_return_path As String, _
ByVal receipt_return As String, ByVal comment As String, _
ByVal subject As String, ByVal IsExpression As Boolean, ByVal body As String) As Int64
            Dim Tmp As LoadVars = New LoadVars()
            Dim Response As String
            Tmp.Method = "Net_SendMailEx"
            Tmp.AddParam("Param1", CType(NetCard, String))
            Tmp.AddParam("Param2", sender)
            Tmp.AddParam("Param3", mailto)
            Tmp.AddParam("Param4", cc)
            Tmp.AddParam("Param5", bcc)
            Tmp.AddParam("Param6", error_return_path)
            Tmp.AddParam("Param7", receipt_return)
            Tmp.AddParam("Param8", comment)
            Tmp.AddParam("Param9", subject)
            If IsExpression Then
                Tmp.AddParam("Param10", "1")
            Else
                Tmp.AddParam("Param10", "0")
            End If
            Tmp.AddParam("Param11", body)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

#End Region

#Region " Private Functions "

        ''' <summary>
        ''' Same status rule as the other wrappers, with the method name read from the request that
        ''' also received the reply.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, x.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Two-argument form for replies loaded into a separate object.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars, ByVal source As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, source.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function

#End Region

    End Class


    ''' <summary>
    ''' Serial port access. Send and Read keep one reusable request and reply pair per port, and
    ''' only for ports 1 and 2; ClearReadBuffer reuses its own request, and the other calls build a
    ''' fresh LoadVars each time.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> Public Class Serials_Class
        Public Event [Error](ByVal e As System.EventArgs)
        Private IP As String

        'Instance Variables
        Private blocking As Boolean
        ''' <summary>
        ''' Both flags are reset to False at the end of every Send call, whichever port was given.
        ''' </summary>
        Private xblocking As Boolean
        ''' <summary>
        ''' Request and reply pair for port 1 sends. Replies are separate objects without a Method,
        ''' so CheckError needs the request passed in to name the call. Serial1_Response is also the
        ''' reply target of ClearReadBuffer for every port.
        ''' </summary>
        Private Serial1_Response, Serial1_Send As LoadVars
        Private Serial2_Response, Serial2_Send As LoadVars
        ''' <summary>
        ''' Same pairing for Serial_Read, one pair per port.
        ''' </summary>
        Private Serial1_ReadResponse, Serial1_Read As LoadVars
        Private Serial2_ReadResponse, Serial2_Read As LoadVars
        ''' <summary>
        ''' Reusable Serial_ClearReadBuffer request; its Param1 is set again on every
        ''' ClearReadBuffer call.
        ''' </summary>
        Private ClearBuffer As LoadVars

        ''' <summary>
        ''' Creates every reusable object once and fixes its Method name here, so Send, Read and
        ''' ClearReadBuffer only add parameters before sending.
        ''' </summary>
        Public Sub New(ByVal ipAddress As String)
            MyBase.New()
            IP = ipAddress
            Serial1_Response = New LoadVars
            Serial1_Send = New LoadVars
            Serial1_Send.Method = "Serial_Send"

            Serial2_Response = New LoadVars
            Serial2_Send = New LoadVars
            Serial2_Send.Method = "Serial_Send"

            Serial1_ReadResponse = New LoadVars
            Serial1_Read = New LoadVars
            Serial1_Read.Method = "Serial_Read"

            Serial2_ReadResponse = New LoadVars
            Serial2_Read = New LoadVars
            Serial2_Read.Method = "Serial_Read"
            ClearBuffer = New LoadVars
            ClearBuffer.Method = "Serial_ClearReadBuffer"
        End Sub

#Region " Utility Methods "

        ''' <summary>
        ''' Port number in Param1; returns the settings text from response1, or "" when rejected.
        ''' </summary>
        Public Function GetSettings(ByVal serialPort As Int32) As String
            Dim tmp As LoadVars = New LoadVars
            Dim Response As String
            tmp.Method = "Serial_GetSettings"
            tmp.AddParam("Param1", CType(serialPort, String))
            tmp.sendAndLoad("http://" & IP & "/RPC", tmp)
            If CheckError(tmp) Then
                tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Handles only ports 1 and 2. For any other number nothing is sent and the result is 0,
        ''' retVar's default, not -1. For a handled port the parameters are Encoding "2", the port
        ''' number, cmd and "200", and the result is response1 as Int64, or -1 when rejected.
        ''' </summary>
        Public Function Send(ByVal serialPort As Int32, ByVal cmd As String) As Int64
            Dim retVar As Int64
            Dim response As String
            If serialPort = 1 Then
                Serial1_Send.AddParam("Encoding", "2")
                Serial1_Send.AddParam("Param1", "1")
                Serial1_Send.AddParam("Param2", cmd)
                Serial1_Send.AddParam("Param3", "200")
                ' The reply goes into Serial1_Response rather than back into the request, which is
                ' why the two-argument CheckError is given Serial1_Send to name Serial_Send in a
                ' fault.
                Serial1_Send.sendAndLoad("http://" & IP & "/RPC", Serial1_Response)
                If CheckError(Serial1_Response, Serial1_Send) Then
                    Serial1_Response.ReadReturn("response1", response)
                    retVar = (CType(response, Int64))
                Else
                    retVar = -1
                End If
            End If
            Dim Bresponse As String
            ' A separate If rather than ElseIf; serialPort cannot equal both 1 and 2, so at most
            ' one branch sends.
            If serialPort = 2 Then
                Serial2_Send.AddParam("Encoding", "2")
                Serial2_Send.AddParam("Param1", "2")
                Serial2_Send.AddParam("Param2", cmd)
                Serial2_Send.AddParam("Param3", "200")
                Serial2_Send.sendAndLoad("http://" & IP & "/RPC", Serial2_Response)
                If CheckError(Serial2_Response, Serial2_Send) Then
                    Serial2_Response.ReadReturn("response1", Bresponse)
                    retVar = (CType(Bresponse, Int64))
                Else
                    retVar = -1
                End If
            End If

            ' Runs after either branch and also for unhandled port numbers.
            If Me.blocking Then Me.blocking = False
            If Me.xblocking Then Me.xblocking = False
            Return retVar
        End Function

        ''' <summary>
        ''' Port, expression and wait time go in Param1..Param3 as text; response1 comes back as
        ''' Int64, or -1 when rejected.
        ''' </summary>
        Public Function SendExpression(ByVal serialPort As Int32, ByVal expression As String, ByVal MaxWaitMS As Int32) As Int64
            Dim tmp As LoadVars = New LoadVars()
            Dim Response As String
            tmp.Method = "Serial_SendExpression"
            tmp.AddParam("Param1", CType(serialPort, String))
            tmp.AddParam("Param2", expression)
            tmp.AddParam("Param3", CType(MaxWaitMS, String))
            tmp.sendAndLoad("http://" & IP & "/RPC", tmp)
            If CheckError(tmp) Then
                tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Reads from port 1 or 2 through the reusable pairs. Response starts as Nothing, so an
        ''' unhandled port or a rejected reply returns Nothing, not the "" that most String methods
        ''' here return.
        ''' </summary>
        Public Function Read(ByVal serialPort As Int32) As String
            Dim Response As String
            If serialPort = 1 Then
                Serial1_Read.AddParam("Param1", "1")
                Serial1_Read.sendAndLoad("http://" & IP & "/RPC", Serial1_ReadResponse)
                If CheckError(Serial1_ReadResponse, Serial1_Read) Then
                    Serial1_ReadResponse.ReadReturn("response1", Response)
                End If
            End If
            If serialPort = 2 Then
                Serial2_Read.AddParam("Param1", "2")
                Serial2_Read.sendAndLoad("http://" & IP & "/RPC", Serial2_ReadResponse)
                If CheckError(Serial2_ReadResponse, Serial2_Read) Then
                    Serial2_ReadResponse.ReadReturn("response1", Response)
                End If
            End If
            Return Response
        End Function

        ''' <summary>
        ''' Any port number is accepted and sent in Param1. The reply is loaded into
        ''' Serial1_Response whatever the port, replacing whatever a port 1 Send left there. Returns
        ''' response1 as Boolean, or False when rejected.
        ''' </summary>
        Public Function ClearReadBuffer(ByVal port As Int32) As Boolean
            Dim Response As String
            ClearBuffer.AddParam("Param1", CType(port, String))
            ClearBuffer.sendAndLoad("http://" & IP & "/RPC", Serial1_Response)
            If CheckError(Serial1_Response, ClearBuffer) Then
                Serial1_Response.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Port in Param1; the buffer count is parsed as Int64, -1 when rejected.
        ''' </summary>
        Public Function ReadBufferCount(ByVal serialPort As Int32) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "Serial_ReadBufferCount"
            Tmp.AddParam("Param1", CType(serialPort, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Count of serial ports, -1 when rejected; Send and Read still handle only ports 1 and 2
        ''' whatever this reports.
        ''' </summary>
        Public Function GetPortCount() As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "Serial_GetPortCount"
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

#End Region

#Region " Private Functions "

        ''' <summary>
        ''' One-argument form, used by the calls that load the reply into their own request.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, x.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Two-argument form used by Send, Read and ClearReadBuffer, whose replies land in separate
        ''' objects.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars, ByVal source As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, source.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function

#End Region

    End Class


    ''' <summary>
    ''' Relay control by port number: switch on, switch off, read state and count ports.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> Public Class Relay_Class
        Public Event [Error](ByVal e As System.EventArgs)
        Private IP As String
        'Instance Variables
        Private RelayTriggerOn, RelayTriggerOff As LoadVars
        ''' <summary>
        ''' RelayTriggerOn, RelayTriggerOff and RelayResponse are created with their Method names in
        ''' the constructor, while On, Off and GetState each build their own LoadVars per call.
        ''' </summary>
        Private RelayResponse As LoadVars

        ''' <summary>
        ''' Prepares the three shared LoadVars described above and stores the address used for every
        ''' URL.
        ''' </summary>
        Public Sub New(ByVal ipAddress As String)
            MyBase.New()
            IP = ipAddress
            RelayTriggerOn = New LoadVars()
            RelayTriggerOn.Method = "Relay_On"
            RelayTriggerOff = New LoadVars()
            RelayTriggerOff.Method = "Relay_Off"
            RelayResponse = New LoadVars()
        End Sub

#Region " Utility Methods "

        ''' <summary>
        ''' On is a VB keyword, hence the brackets. The port goes in Param1 and response1 comes back
        ''' as Boolean; False is returned when the reply is rejected.
        ''' </summary>
        Public Function [On](ByVal port As Int32) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "Relay_On"
            Tmp.AddParam("Param1", CType(port, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Mirror of On using Relay_Off with the port in Param1; False when rejected.
        ''' </summary>
        Public Function Off(ByVal port As Int32) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "Relay_Off"
            Tmp.AddParam("Param1", CType(port, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Relay state parsed from response1 as Int64; -1 when rejected.
        ''' </summary>
        Public Function GetState(ByVal port As Int32) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "Relay_GetState"
            Tmp.AddParam("Param1", CType(port, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Relay count as Int64, -1 when rejected.
        ''' </summary>
        Public Function GetPortCount() As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "Relay_GetPortCount"
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1

        End Function

#End Region

#Region " Private Functions "

        ''' <summary>
        ''' One-argument form: the method name comes from the request that also holds the reply.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, x.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Two-argument form: fault fields from x, method name from source.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars, ByVal source As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, source.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function

#End Region

    End Class


    ''' <summary>
    ''' Digital I/O: reading a port, opening and closing output mode, checking output and pull-up
    ''' state, and counting ports.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> Public Class DIO_Class
        Public Event [Error](ByVal e As System.EventArgs)
        Private IP As String

        ''' <summary>
        ''' _DIO_Read is created once here; Read reuses it on every call.
        ''' </summary>
        Public Sub New(ByVal ipAddress As String)
            MyBase.New()
            IP = ipAddress
            _DIO_Read = New LoadVars
            _DIO_Read.Method = "DIO_Read"
        End Sub

#Region " Utility Methods "

        ''' <summary>
        ''' Read uses _DIO_Read as both request and reply target with an explicit "POST", so the
        ''' one-argument CheckError finds the method name on that same object. Returns the port
        ''' value as Int64, or -1 when rejected.
        ''' </summary>
        Public Function Read(ByVal port As Int32) As Int64
            ' Setting Method on every call keeps DIO_Read on the object that also received the
            ' previous reply.
            _DIO_Read.Method = "DIO_Read"
            _DIO_Read.AddParam("Param1", CType(port, String))

            ' Target and request are the same object, so reply fields are read from _DIO_Read
            ' directly after this call.
            _DIO_Read.sendAndLoad("http://" & IP & "/RPC", _DIO_Read, "POST")
            Dim Response As String
            If CheckError(_DIO_Read) Then
                _DIO_Read.ReadReturn("response1", Response)

                Return CType(Response, Int64)
            End If
            Return -1

        End Function

        ''' <summary>
        ''' Port in Param1; response1 as Boolean, False when rejected.
        ''' </summary>
        Public Function OutputMode_Close(ByVal port As Int32) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "DIO_OutputMode_Close"
            Tmp.AddParam("Param1", CType(port, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Counterpart of OutputMode_Close using DIO_OutputMode_Open; False when rejected.
        ''' </summary>
        Public Function OutputMode_Open(ByVal port As Int32) As Boolean
            Dim tmp As LoadVars = New LoadVars
            Dim Response As String
            tmp.Method = "DIO_OutputMode_Open"
            tmp.AddParam("Param1", CType(port, String))
            tmp.sendAndLoad("http://" & IP & "/RPC", tmp)
            If CheckError(tmp) Then
                tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Returned as Int64 from response1, not as Boolean; -1 marks a rejected reply.
        ''' </summary>
        Public Function IsOutput(ByVal port As Int32) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "DIO_IsOutput"
            Tmp.AddParam("Param1", CType(port, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Pull-up state as Int64 from response1; -1 when rejected.
        ''' </summary>
        Public Function IsPulledUp(ByVal port As Int32) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "DIO_IsPulledUp"
            Tmp.AddParam("Param1", CType(port, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Port count as Int64, -1 when rejected.
        ''' </summary>
        Public Function GetPortCount() As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "DIO_GetPortCount"
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

#End Region

#Region " Private Variables "
        ''' <summary>
        ''' Shared by every Read call on this instance, so two threads calling Read on one DIO_Class
        ''' would share one request and reply object.
        ''' </summary>
        Private _DIO_Read As LoadVars
#End Region

#Region " Private Functions "

        ''' <summary>
        ''' One-argument form, used by Read and the per-call requests alike.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, x.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Two-argument form taking the method name from a separate request.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars, ByVal source As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, source.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Analog ports: voltage and raw digital readings, conversion between them, per-port limits and
    ''' setters. Every call builds a fresh LoadVars.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> Public Class AD_Class
        Public Event [Error](ByVal e As System.EventArgs)
        Private IP As String

        Public Sub New(ByVal ipAddress As String)
            MyBase.New()
            IP = ipAddress
        End Sub

#Region " Utility Methods "

        ''' <summary>
        ''' Voltage parsed from response1 with CType to Double, which follows the current culture's
        ''' decimal separator; -1 when rejected.
        ''' </summary>
        Public Function ReadVoltage(ByVal port As Int32) As Double
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "AD_ReadVoltage"
            Tmp.AddParam("Param1", CType(port, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Double)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Raw reading parsed as Int64; -1 when rejected.
        ''' </summary>
        Public Function ReadDigital(ByVal port As Int32) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "AD_ReadDigital"
            Tmp.AddParam("Param1", CType(port, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1

        End Function

        ''' <summary>
        ''' Port and raw value in Param1 and Param2; returns the unit's converted voltage as Double,
        ''' or -1 when rejected.
        ''' </summary>
        Public Function DigitalToVoltage(ByVal port As Int32, ByVal digital As Int32) As Double
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "AD_DigitalToVoltage"
            Tmp.AddParam("Param1", CType(port, String))
            Tmp.AddParam("Param2", CType(digital, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Double)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Upper voltage limit for the port, as Double; -1 when rejected.
        ''' </summary>
        Public Function MaxVoltage(ByVal port As Int32) As Double
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "AD_MaxVoltage"
            Tmp.AddParam("Param1", CType(port, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Double)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' The port is Int64 here while MaxVoltage takes Int32; both are sent as the same decimal
        ''' text.
        ''' </summary>
        Public Function MinVoltage(ByVal port As Int64) As Double
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "AD_MinVoltage"
            Tmp.AddParam("Param1", CType(port, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Double)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Upper raw limit as Int64; -1 when rejected.
        ''' </summary>
        Public Function MaxDigital(ByVal port As Int32) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "AD_MaxDigital"
            Tmp.AddParam("Param1", CType(port, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Lower raw limit as Int64, port taken as Int64; -1 when rejected.
        ''' </summary>
        Public Function MinDigital(ByVal port As Int64) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "AD_MinDigital"
            Tmp.AddParam("Param1", CType(port, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Analog port count; -1 when rejected.
        ''' </summary>
        Public Function GetPortCount() As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "AD_GetPortCount"
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Port in Param1, voltage in Param2; response1 as Boolean, False when rejected.
        ''' </summary>
        Public Function SetVoltage(ByVal port As Int64, ByVal val As Double) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "AD_SetVoltage"
            Tmp.AddParam("Param1", CType(port, String))
            ' CType formats the Double with the current culture, so 1.5 is sent as "1.5" or "1,5"
            ' depending on the machine's regional settings.
            Tmp.AddParam("Param2", CType(val, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Port and raw value both sent as decimal text; response1 as Boolean, False when rejected.
        ''' </summary>
        Public Function SetDigital(ByVal port As Int64, ByVal val As Int64) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "AD_SetDigital"
            Tmp.AddParam("Param1", CType(port, String))
            Tmp.AddParam("Param2", CType(val, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

#End Region

#Region " Private Functions "

        ''' <summary>
        ''' One-argument form: method name from the request that also holds the reply.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, x.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Two-argument form: fault fields from x, method name from source.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars, ByVal source As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, source.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function

#End Region

    End Class


    ''' <summary>
    ''' Infrared: sending named commands or raw data on a port, and listing stored groups, commands
    ''' and group details.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> Public Class IR_Class
        Public Event [Error](ByVal e As System.EventArgs)
        Private IP As String

        'Instance Vars
        Private IR_Send As LoadVars
        ''' <summary>
        ''' IR_Send is the reusable IR_SendCommand request and IRResponse its separate reply target;
        ''' together they need the two-argument CheckError.
        ''' </summary>
        Private IRResponse As LoadVars

        ''' <summary>
        ''' Fixes IR_Send's Method once, so SendCommand only adds its three parameters.
        ''' </summary>
        Public Sub New(ByVal ipAddress As String)
            MyBase.New()
            IP = ipAddress
            IR_Send = New LoadVars
            IR_Send.Method = "IR_SendCommand"
            IRResponse = New LoadVars
        End Sub

#Region " Utility Methods "

        ''' <summary>
        ''' Port, group and command go in Param1..Param3 of the reused request; the reply goes into
        ''' IRResponse, and response1 is returned as Boolean, False when rejected.
        ''' </summary>
        Public Function SendCommand(ByVal port As Int32, ByVal group As String, ByVal command As String) As Boolean
            IR_Send.AddParam("Param1", CType(port, String))
            IR_Send.AddParam("Param2", group)
            IR_Send.AddParam("Param3", command)
            IR_Send.sendAndLoad("http://" & IP & "/RPC", IRResponse)
            Dim Response As String
            ' IRResponse has no Method of its own, so IR_Send is passed to name IR_SendCommand in
            ' a fault.
            If CheckError(IRResponse, IR_Send) Then
                IRResponse.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Builds a fresh request each time; sequence and repeat are sent as the text given,
        ''' without conversion.
        ''' </summary>
        Public Function SendCommandEx(ByVal port As Int64, ByVal group As String, ByVal command As String, ByVal sequence As String, ByVal repeat As String) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "IR_SendCommandEx"
            Tmp.AddParam("Param1", CType(port, String))
            Tmp.AddParam("Param2", group)
            Tmp.AddParam("Param3", command)
            Tmp.AddParam("Param4", sequence)
            Tmp.AddParam("Param5", repeat)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Port and sequence sent as decimal text, data as given; response1 as Boolean, False when
        ''' rejected.
        ''' </summary>
        Public Function SendData(ByVal port As Int32, ByVal sequence As Int32, ByVal data As String) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "IR_SendData"
            Tmp.AddParam("Param1", CType(port, String))
            Tmp.AddParam("Param2", CType(sequence, String))
            Tmp.AddParam("Param3", data)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' The whole group list comes back as one response1 string, unlike ListAllCommands, which
        ''' gathers several fields.
        ''' </summary>
        Public Function ListAllGroups() As String
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "IR_ListAllGroups"
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""

        End Function

        ''' <summary>
        ''' Group name in Param1; the command list for that group comes back as a single response1
        ''' string.
        ''' </summary>
        Public Function ListAllCommandsInGroup(ByVal group As String) As String
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "IR_ListAllCommandsInGroup"
            Tmp.AddParam("Param1", group)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""

        End Function

        ''' <summary>
        ''' Reads each responseN field into an Object array until the marker text. With no fields,
        ''' or when the reply is rejected, the array was never allocated and Nothing is returned.
        ''' </summary>
        Public Function ListAllCommands() As Object()
            Dim x As Integer
            x = -1
            Dim retValue() As Object
            Dim Tmp As LoadVars = New LoadVars()
            Dim response As String
            Tmp.Method = "IR_ListAllCommands"
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Dim y As Integer
                y = 1
                Tmp.ReadReturn("response" & CStr(y), response)
                Do While response <> "500 Return parameter was not found."
                    x += 1
                    ReDim Preserve retValue(x)
                    retValue(x) = response
                    y += 1
                    Tmp.ReadReturn("response" & CStr(y), response)
                Loop

                Return retValue
            End If
            Return retValue
        End Function

        ''' <summary>
        ''' Group name in Param1; returns response1, "" when rejected. The next three getters follow
        ''' the same pattern with other remote methods.
        ''' </summary>
        Public Function GetGroupMake(ByVal group As String) As String
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "IR_GetGroupMake"
            Tmp.AddParam("Param1", group)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""
        End Function

        Public Function GetGroupModel(ByVal group As String) As String
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "IR_GetGroupModel"
            Tmp.AddParam("Param1", group)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""
        End Function

        Public Function GetGroupRemote(ByVal group As String) As String
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "IR_GetGroupRemote"
            Tmp.AddParam("Param1", group)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""

        End Function

        Public Function GetGroupComment(ByVal group As String) As String
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "IR_GetGroupComment"
            Tmp.AddParam("Param1", group)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""
        End Function

        ''' <summary>
        ''' IR port count as Int64, -1 when rejected.
        ''' </summary>
        Public Function GetPortCount() As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "IR_GetPortCount"
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

#End Region

#Region " Private Functions "


        ''' <summary>
        ''' One-argument form for calls whose reply shares the request object.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, x.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Two-argument form used by SendCommand, whose reply lands in IRResponse.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars, ByVal source As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, source.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Switches the unit's event manager on or off, reads whether it is on, and waits for change
    ''' notifications.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> Public Class EventMgr_Class
        Public Event [Error](ByVal e As System.EventArgs)
        Private IP As String
        Public Sub New(ByVal ipAddress As String)
            MyBase.New()
            IP = ipAddress
        End Sub

#Region " Utility Methods "

        ''' <summary>
        ''' response1 as Boolean; False both when the manager is off and when the reply is rejected.
        ''' </summary>
        Public Function IsEventManagerEnabled() As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "IsEventManagerEnabled"
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Sends the Boolean as the text "True" or "False", whereas the IsExpression flags
        ''' elsewhere go out as "1" and "0".
        ''' </summary>
        Public Function EnableEventManager(ByVal status As Boolean) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "EnableEventManager"
            Tmp.AddParam("Param1", CType(status, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' changeMask and timeOut go in Param1 and Param2 as decimal text; response1 as Int64, -1
        ''' when rejected. The result is read directly after sendAndLoad.
        ''' </summary>
        Public Function WaitOnChangeEvent(ByVal changeMask As Int32, ByVal timeOut As Int32) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "WaitOnChangeEvent"
            Tmp.AddParam("Param1", CType(changeMask, String))
            Tmp.AddParam("Param2", CType(timeOut, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

#End Region

#Region " Private Functions "

        ''' <summary>
        ''' One-argument form: method name from the request that also holds the reply.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, x.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Two-argument form: fault fields from x, method name from source.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars, ByVal source As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, source.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function
#End Region

    End Class

    ''' <summary>
    ''' Creates, edits, deletes, queries, schedules and triggers events in the unit's event manager.
    ''' Apart from the one-argument TriggerEventByName, every call builds a fresh LoadVars.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> Public Class Events_Class
        Public Event [Error](ByVal e As System.EventArgs)
        Private IP As String

        'Instance Variables
        Private run_Event As LoadVars

        Public Sub New(ByVal ipAddress As String)
            MyBase.New()
            IP = ipAddress
            ' run_Event is both request and reply target for the one-argument TriggerEventByName,
            ' so its Method is fixed once here.
            run_Event = New LoadVars()
            run_Event.Method = "TriggerEventByName"
        End Sub

#Region " Utility Methods "
        ''' <summary>
        ''' Name, type, concurrency, source and match go in Param1..Param5; response1 is parsed as
        ''' Int64, -1 when rejected.
        ''' </summary>
        Public Function AddEvent(ByVal name As String, ByVal type As Int32, ByVal concurrent As Int32, ByVal source As String, ByVal match As String) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "AddEvent"
            Tmp.AddParam("Param1", name)
            Tmp.AddParam("Param2", CType(type, String))
            Tmp.AddParam("Param3", CType(concurrent, String))
            Tmp.AddParam("Param4", source)
            Tmp.AddParam("Param5", match)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Event id, clone flag and new name in Param1..Param3; cloneActions is sent as decimal
        ''' text. Returns response1 as Int64, -1 when rejected.
        ''' </summary>
        Public Function CloneEventById(ByVal eventID As Int32, ByVal cloneActions As Int32, ByVal newName As String) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "CloneEventById"
            Tmp.AddParam("Param1", CType(eventID, String))
            Tmp.AddParam("Param2", CType(cloneActions, String))
            Tmp.AddParam("Param3", newName)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1

        End Function

        ''' <summary>
        ''' Id in Param1; response1 as Boolean, False when rejected.
        ''' </summary>
        Public Function DeleteEventById(ByVal eventID As Int32) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "DeleteEventById"
            Tmp.AddParam("Param1", CType(eventID, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False

        End Function

        ''' <summary>
        ''' Name in Param1; response1 as Boolean, False when rejected.
        ''' </summary>
        Public Function DeleteEventByName(ByVal name As String) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "DeleteEventByName"
            Tmp.AddParam("Param1", name)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False

        End Function

        ''' <summary>
        ''' The remote method is GetEventByIdx; the index goes in Param1 and response1 comes back as
        ''' Int64, -1 when rejected.
        ''' </summary>
        Public Function GetEventByIndex(ByVal index As Int32) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetEventByIdx"
            Tmp.AddParam("Param1", CType(index, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1

        End Function

        ''' <summary>
        ''' Name in Param1; response1 as Int64, -1 when rejected.
        ''' </summary>
        Public Function GetEventByName(ByVal name As String) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetEventByName"
            Tmp.AddParam("Param1", name)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Concurrency setting for an event id, as Int64; -1 when rejected.
        ''' </summary>
        Public Function GetEventConcurrent(ByVal id As Int32) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetEventConcurrent"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Event count, -1 when rejected; GetEventByIndex takes indexes within this count.
        ''' </summary>
        Public Function GetEventCount() As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetEventCount"
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Group text for an event id, "" when rejected; GetEventHost below follows the same
        ''' pattern.
        ''' </summary>
        Public Function GetEventGroup(ByVal id As Int32) As String
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetEventGroup"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""
        End Function

        Public Function GetEventHost(ByVal id As Int32) As String
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetEventHost"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""

        End Function

        ''' <summary>
        ''' The remote method is GetEventIdxById; it maps an id back to its index as Int64, -1 when
        ''' rejected.
        ''' </summary>
        Public Function GetEventIndexByID(ByVal id As Int32) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetEventIdxById"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Match text for an event id, "" when rejected; GetEventName below follows the same
        ''' pattern.
        ''' </summary>
        Public Function GetEventMatch(ByVal id As Int32) As String
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetEventMatch"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""

        End Function

        Public Function GetEventName(ByVal id As Int32) As String
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetEventName"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""

        End Function

        ''' <summary>
        ''' Id and option type in Param1 and Param2; response1 as Int64, -1 when rejected.
        ''' </summary>
        Public Function GetEventOption(ByVal id As Int32, ByVal type As Int32) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetEventOption"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.AddParam("Param2", CType(type, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1

        End Function

        ''' <summary>
        ''' The id is an Object converted with CType to String, so an Int32, an Int64 or numeric
        ''' text all arrive as the same decimal text; an object that cannot be converted throws
        ''' InvalidCastException.
        ''' </summary>
        Public Function GetEventSchClockType(ByVal id As Object) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetEventSchClockType"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' This and the schedule getters down to GetEventSchSecond each send the id in Param1 and
        ''' parse response1 as Int64, returning -1 when rejected; they read back the fields
        ''' SetEventSchedule writes.
        ''' </summary>
        Public Function GetEventSchRecurType(ByVal id As Int32) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetEventSchRecurType"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        Public Function GetEventSchMaskOrDay(ByVal id As Int32) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetEventSchMaskOrDay"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        Public Function GetEventSchMonth(ByVal id As Int32) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetEventSchMonth"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        Public Function GetEventSchYear(ByVal id As Int32) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetEventSchYear"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        Public Function GetEventSchRecurEveryN(ByVal id As Int32) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetEventSchRecurEveryN"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        Public Function GetEventSchHour(ByVal id As Int32) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetEventSchHour"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        Public Function GetEventSchMinute(ByVal id As Int32) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetEventSchMinute"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        Public Function GetEventSchSecond(ByVal id As Int32) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetEventSchSecond"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Source text for an event id, "" when rejected.
        ''' </summary>
        Public Function GetEventSource(ByVal id As Int32) As String
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetEventSource"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Event type as Int64, -1 when rejected.
        ''' </summary>
        Public Function GetEventType(ByVal id As Int32) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetEventType"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Id first, then the same five fields as AddEvent, so every field moves up one parameter
        ''' number; response1 as Boolean, False when rejected.
        ''' </summary>
        Public Function SetEventByID(ByVal id As Int32, ByVal name As String, ByVal type As Int32, ByVal concurrent As Int32, ByVal source As String, ByVal match As String) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "SetEventById"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.AddParam("Param2", name)
            Tmp.AddParam("Param3", CType(type, String))
            Tmp.AddParam("Param4", CType(concurrent, String))
            Tmp.AddParam("Param5", source)
            Tmp.AddParam("Param6", match)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Same fields as AddEvent in the same Param1..Param5 order, addressed by name; False when
        ''' rejected.
        ''' </summary>
        Public Function SetEventByName(ByVal name As String, ByVal type As Int32, ByVal concurrent As Int32, ByVal source As String, ByVal match As String) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "SetEventByName"
            Tmp.AddParam("Param1", name)
            Tmp.AddParam("Param2", CType(type, String))
            Tmp.AddParam("Param3", CType(concurrent, String))
            Tmp.AddParam("Param4", source)
            Tmp.AddParam("Param5", match)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' val is sent as given text, while SetActionOption in Action_Class takes an Int32 for the
        ''' same position.
        ''' </summary>
        Public Function SetEventOption(ByVal id As Int32, ByVal type As Int32, ByVal val As String) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "SetEventOption"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.AddParam("Param2", CType(type, String))
            Tmp.AddParam("Param3", val)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Nine fields in Param1..Param9 in the order id, recur, MaskOrDay, month, year,
        ''' RecurEveryN, hour, minute, second, each sent as decimal text; response1 as Boolean,
        ''' False when rejected.
        ''' </summary>
        Public Function SetEventSchedule(ByVal id As Int32, ByVal recur As Int32, ByVal MaskOrDay As Int32, ByVal month As Int32, ByVal year As Int32, ByVal RecurEveryN As Int32, ByVal hour As Int32, ByVal minute As Int32, ByVal second As Int32) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "SetEventSchedule"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.AddParam("Param2", CType(recur, String))
            Tmp.AddParam("Param3", CType(MaskOrDay, String))
            Tmp.AddParam("Param4", CType(month, String))
            Tmp.AddParam("Param5", CType(year, String))
            Tmp.AddParam("Param6", CType(RecurEveryN, String))
            Tmp.AddParam("Param7", CType(hour, String))
            Tmp.AddParam("Param8", CType(minute, String))
            Tmp.AddParam("Param9", CType(second, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Reuses run_Event as request and reply target, sending the name with fixed Param2 "200",
        ''' Param3 "1" and Param4 "1"; the four-argument overload lets the caller choose those
        ''' values. Two threads calling this on one instance would share run_Event.
        ''' </summary>
        Public Function TriggerEventByName(ByVal eventName As String) As Boolean
            Dim Response As String
            ' The parameters are added again on every call to the same object.
            run_Event.AddParam("Param1", eventName)
            run_Event.AddParam("Param2", "200")
            run_Event.AddParam("Param3", "1")
            run_Event.AddParam("Param4", "1")
            ' Sent with explicit "POST"; the reply is loaded into run_Event itself, so the
            ' one-argument CheckError finds TriggerEventByName on it.
            run_Event.sendAndLoad("http://" & IP & "/RPC", run_Event, "POST")
            If CheckError(run_Event) Then
                run_Event.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Builds a fresh request each time and passes Time, Source and Data as the given text in
        ''' Param2..Param4.
        ''' </summary>
        Public Function TriggerEventByName(ByVal Name As String, ByVal Time As String, ByVal Source As String, ByVal Data As String) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "TriggerEventByName"
            Tmp.AddParam("Param1", Name)
            Tmp.AddParam("Param2", Time)
            Tmp.AddParam("Param3", Source)
            Tmp.AddParam("Param4", Data)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' The id is Int64 here while most getters take Int32; the card text comes back in
        ''' response1, "" when rejected.
        ''' </summary>
        Public Function GetEventNetCard(ByVal id As Int64) As String
            Dim Response As String
            Dim Tmp As LoadVars = New LoadVars()
            Tmp.Method = "GetEventNetCard"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""
        End Function


        ''' <summary>
        ''' Collects responseN fields until the marker, converting each to Int64 and storing it
        ''' boxed in an Object array. With no fields or a rejected reply the result is Nothing; a
        ''' field that is not numeric throws InvalidCastException.
        ''' </summary>
        Public Function GetEventIds() As Object()
            Dim retValue() As Object
            Dim Tmp As LoadVars = New LoadVars
            Tmp.Method = "GetEventIds"
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            Dim z, y As Int32
            Dim output() As Object
            Dim Response As String
            If CheckError(Tmp) Then
                y = -1
                z = 1
                Tmp.ReadReturn("response" & CType(z, String), Response)
                Do While Response <> "500 Return parameter was not found."
                    y += 1
                    ReDim Preserve output(y)
                    ' Each id is stored as a boxed Int64, so callers must unbox to Int64, not
                    ' Int32.
                    output(y) = CType(Response, Int64)
                    z += 1
                    Tmp.ReadReturn("response" & CType(z, String), Response)
                Loop
                Return output
            End If
            ' retValue is never assigned, so the rejected path always returns Nothing.
            Return retValue
        End Function

        ''' <summary>
        ''' Same loop as GetEventIds but keeps each field as its String text; Nothing with no fields
        ''' or a rejected reply.
        ''' </summary>
        Public Function GetEventInfo(ByVal id As Int64) As Object()
            Dim retValue() As Object
            Dim Tmp As LoadVars = New LoadVars
            Tmp.Method = "GetEventInfo"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            Dim z, y As Int32
            Dim output() As Object
            Dim Response As String
            If CheckError(Tmp) Then
                y = -1
                z = 1
                Tmp.ReadReturn("response" & CType(z, String), Response)
                Do While Response <> "500 Return parameter was not found."
                    y += 1
                    ReDim Preserve output(y)
                    output(y) = Response
                    z += 1
                    Tmp.ReadReturn("response" & CType(z, String), Response)
                Loop
                Return output
            End If
            Return retValue
        End Function

#End Region

#Region " Private Functions "

        ''' <summary>
        ''' One-argument form: method name from the request that also holds the reply.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, x.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Two-argument form: fault fields from x, method name from source.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars, ByVal source As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, source.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function

#End Region

    End Class


    ''' <summary>
    ''' Manages the actions attached to events: adding, deleting, moving, reading and setting their
    ''' properties. Every call builds a fresh LoadVars.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> Public Class Action_Class
        Public Event [Error](ByVal e As System.EventArgs)
        Private IP As String
        Public Sub New(ByVal ipAddress As String)
            MyBase.New()
            IP = ipAddress
        End Sub

#Region " Utility Methods "
        ''' <summary>
        ''' Remote name AddActionByEvId. Eight fields go in Param1..Param8 in the order eventID,
        ''' name, type, delay, dutyCycle, stopAfter, port, output; response1 as Boolean, False when
        ''' rejected.
        ''' </summary>
        Public Function AddActionByEventID(ByVal eventID As Int32, ByVal name As String, ByVal type As Int32, ByVal delay As Int32, ByVal dutyCycle As Double, ByVal stopAfter As Int32, ByVal port As String, ByVal output As String) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "AddActionByEvId"
            Tmp.AddParam("Param1", CType(eventID, String))
            Tmp.AddParam("Param2", name)
            Tmp.AddParam("Param3", CType(type, String))
            Tmp.AddParam("Param4", CType(delay, String))
            ' The duty cycle is formatted with the current culture, so 0.5 may go out as "0,5" on
            ' some machines.
            Tmp.AddParam("Param5", CType(dutyCycle, String))
            Tmp.AddParam("Param6", CType(stopAfter, String))
            Tmp.AddParam("Param7", port)
            Tmp.AddParam("Param8", output)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Remote name AddActionByEvName; identical parameter layout to AddActionByEventID, with
        ''' the event name in Param1 in place of the id.
        ''' </summary>
        Public Function AddActionByEventName(ByVal eventName As String, ByVal name As String, ByVal type As Int32, ByVal delay As Int32, ByVal dutyCycle As Double, ByVal stopAfter As Int32, ByVal port As String, ByVal output As String) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "AddActionByEvName"
            Tmp.AddParam("Param1", eventName)
            Tmp.AddParam("Param2", name)
            Tmp.AddParam("Param3", CType(type, String))
            Tmp.AddParam("Param4", CType(delay, String))
            Tmp.AddParam("Param5", CType(dutyCycle, String))
            Tmp.AddParam("Param6", CType(stopAfter, String))
            Tmp.AddParam("Param7", port)
            Tmp.AddParam("Param8", output)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False

        End Function

        ''' <summary>
        ''' Action id in Param1; False when rejected.
        ''' </summary>
        Public Function DeleteActionByID(ByVal id As Int32) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "DeleteActionById"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False

        End Function

        ''' <summary>
        ''' Remote name DeleteActionByIdx; event id and index in Param1 and Param2, False when
        ''' rejected.
        ''' </summary>
        Public Function DeleteActionByIndex(ByVal eventID As Int32, ByVal index As Int32) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "DeleteActionByIdx"
            Tmp.AddParam("Param1", CType(eventID, String))
            Tmp.AddParam("Param2", CType(index, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False

        End Function

        ''' <summary>
        ''' Event id and action name in Param1 and Param2; False when rejected.
        ''' </summary>
        Public Function DeleteActionByName(ByVal eventID As Int32, ByVal name As String) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "DeleteActionByName"
            Tmp.AddParam("Param1", CType(eventID, String))
            Tmp.AddParam("Param2", name)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False

        End Function

        ''' <summary>
        ''' Remote name GetActionByIdx; returns response1 as Int64, -1 when rejected.
        ''' </summary>
        Public Function GetActionByIndex(ByVal eventID As Int32, ByVal index As Int32) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetActionByIdx"
            Tmp.AddParam("Param1", CType(eventID, String))
            Tmp.AddParam("Param2", CType(index, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1

        End Function

        ''' <summary>
        ''' Event id and action name; response1 as Int64, -1 when rejected.
        ''' </summary>
        Public Function GetActionByName(ByVal eventID As Int32, ByVal name As String) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetActionByName"
            Tmp.AddParam("Param1", CType(eventID, String))
            Tmp.AddParam("Param2", name)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1

        End Function

        ''' <summary>
        ''' Number of actions on an event; -1 when rejected, which also bounds valid indexes for the
        ''' ByIndex calls.
        ''' </summary>
        Public Function GetActionCount(ByVal eventID As Int32) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetActionCount"
            Tmp.AddParam("Param1", CType(eventID, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1

        End Function

        ''' <summary>
        ''' Delay returned as Double, although it is sent as Int32 by the add and set calls; -1 when
        ''' rejected.
        ''' </summary>
        Public Function GetActionDelay(ByVal id As Int32) As Double
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetActionDelay"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Double)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Duty cycle parsed as Double with the current culture's decimal separator; -1 when
        ''' rejected.
        ''' </summary>
        Public Function GetActionDutyCycle(ByVal id As Int32) As Double
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetActionDutyCycle"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Double)
            End If
            Return -1

        End Function

        ''' <summary>
        ''' Host text for an action id, "" when rejected; the name, output and port getters below
        ''' follow the same String pattern.
        ''' </summary>
        Public Function GetActionHost(ByVal id As Int32) As String
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetActionHost"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""

        End Function

        Public Function GetActionName(ByVal id As Int32) As String
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetActionName"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""

        End Function

        ''' <summary>
        ''' Id and option type in Param1 and Param2; response1 as Int64, -1 when rejected.
        ''' </summary>
        Public Function GetActionOption(ByVal id As Int32, ByVal type As Int32) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetActionOption"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.AddParam("Param2", CType(type, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1

        End Function

        Public Function GetActionOutput(ByVal id As Int32) As String
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetActionOutput"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""

        End Function

        Public Function GetActionPort(ByVal id As Int32) As String
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetActionPort"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""

        End Function

        ''' <summary>
        ''' Stop-after time as Int64, -1 when rejected.
        ''' </summary>
        Public Function GetActionStopAfter(ByVal id As Int32) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetActionStopAfter"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        ' Gets an Action's type.
        '
        ' Syntax:
        '
        ' lVal = GetActionType(lId)
        '
        ' Parameters:
        '
        ' lId -  Action id.
        '
        ' Returns:
        '
        ' The action type as defined in the E_ACTION_TYPE section of the System SDK.
        '
        ' Remarks:
        '
        '     EVENT_MANAGER_COMMAND_GETACTIONTYPE = 67
        '
        ' See Also:
        '
        ' ID: 4324 REDIRECT

        Public Function GetActionType(ByVal id As Int32) As Int64
            ' Action id in Param1; the type as Int64 from response1, -1 when rejected.
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetActionType"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function


        ' Moves an Action within the Action list of it's parent Event.
        ' Actions are executed in the order in which they appear in their parent event's action list. Moving an action up or down the event actions list will change
        ' the order in which it is executed.
        '
        ' Syntax:
        '
        ' status = MoveActionByIdx([in] eventId,
        ' [in]actionIndex, [in]where)
        '
        ' Parameters:
        '
        ' eventId [in] - Event id.
        '
        ' actionIndex [in] - Action index in the Event's action list.
        '
        ' where [in] - Where to move the Action; 0 for up a level and 1 for down a level.
        '
        ' Remarks:
        '
        ' EVENT_MANAGER_COMMAND_MOVEACTIONBYIDX = 63

        Public Function MoveActionByIndex(ByVal eventID As Int32, ByVal index As Int32, ByVal where As Int32) As Boolean
            ' Event id, index and direction go in Param1..Param3 as decimal text; response1 as
            ' Boolean, False when rejected.
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "MoveActionByIdx"
            Tmp.AddParam("Param1", CType(eventID, String))
            Tmp.AddParam("Param2", CType(index, String))
            Tmp.AddParam("Param3", CType(where, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False

        End Function

        ' Sets an Action's properties by id.
        ' Changes the Action properties and causes it to execute out of sync from it's time trigger.
        '
        ' Syntax:
        '
        ' status = SetActionById([in] actionID, [in] name, [in] type,
        ' [int] delay, [in] dutyCycle, [int] stopAfter, [in] port,
        ' [in] output)
        '
        ' Parameters:
        '
        ' actionId [in] - Action id.
        '
        ' name [in] - Text name of the action.
        '
        ' type [in] - Type of Action to set; 0 for CONTACT and 1 for IR.
        '
        ' delay [in] - Amount of time in milliseconds before action is to be
        ' Executed.
        '
        ' duty cycle [in] - Action duty cycle. Valid range is 0.000 - 1.000.
        ' This is the ratio of the time the action is in the active state
        ' during one cycle.
        '
        ' stop after [in] - Stop performing the action after this amount of
        ' time (milliseconds). Action will be executed repeatedly (if
        ' dutyCycle is not 1.0) until action has elapsed. Action undefined
        ' with stopAfter = 0. Must be zero if delay is zero.
        '
        ' port [in] - Port on action. May be expression.
        '
        ' output [in] - Action specific data. For relay and contact actions the
        ' output could be a boolean negative (0 for negative, positive for
        ' positive). For IR action, the IR command ID.
        '
        ' Remarks:
        '
        ' EVENT_MANAGER_COMMAND_SETACTIONBYID = 66
        '
        ' See Also:
        '
        ' ID: 4325 REDIRECT


        Public Function SetActionByID(ByVal id As Int32, ByVal name As String, ByVal type As Int32, ByVal delay As Int32, ByVal dutyCycle As Double, ByVal stopAfter As Int32, ByVal port As String, ByVal output As String) As Boolean
            ' Same eight-field layout as AddActionByEventID, with the action id in Param1; False
            ' when rejected.
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "SetActionById"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.AddParam("Param2", name)
            Tmp.AddParam("Param3", CType(type, String))
            Tmp.AddParam("Param4", CType(delay, String))
            Tmp.AddParam("Param5", CType(dutyCycle, String))
            Tmp.AddParam("Param6", CType(stopAfter, String))
            Tmp.AddParam("Param7", port)
            Tmp.AddParam("Param8", output)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Event id and index take Param1 and Param2, so the seven property fields shift to
        ''' Param3..Param9 compared with SetActionByID.
        ''' </summary>
        Public Function SetActionByIndex(ByVal eventID As Int32, ByVal index As Int32, ByVal name As String, ByVal type As Int32, ByVal delay As Int32, ByVal dutyCycle As Double, ByVal stopAfter As Int32, ByVal port As String, ByVal output As String) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "SetActionByIdx"
            Tmp.AddParam("Param1", CType(eventID, String))
            Tmp.AddParam("Param2", CType(index, String))
            Tmp.AddParam("Param3", name)
            Tmp.AddParam("Param4", CType(type, String))
            Tmp.AddParam("Param5", CType(delay, String))
            Tmp.AddParam("Param6", CType(dutyCycle, String))
            Tmp.AddParam("Param7", CType(stopAfter, String))
            Tmp.AddParam("Param8", port)
            Tmp.AddParam("Param9", output)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Same layout as SetActionByID with the event id in Param1; the action is picked by the
        ''' name in Param2.
        ''' </summary>
        Public Function SetActionByName(ByVal eventID As Int32, ByVal name As String, ByVal type As Int32, ByVal delay As Int32, ByVal dutyCycle As Double, ByVal stopAfter As Int32, ByVal port As String, ByVal output As String) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "SetActionByName"
            Tmp.AddParam("Param1", CType(eventID, String))
            Tmp.AddParam("Param2", name)
            Tmp.AddParam("Param3", CType(type, String))
            Tmp.AddParam("Param4", CType(delay, String))
            Tmp.AddParam("Param5", CType(dutyCycle, String))
            Tmp.AddParam("Param6", CType(stopAfter, String))
            Tmp.AddParam("Param7", port)
            Tmp.AddParam("Param8", output)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Id and host text in Param1 and Param2; False when rejected.
        ''' </summary>
        Public Function SetActionHost(ByVal id As Int32, ByVal host As String) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "SetActionHost"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.AddParam("Param2", host)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' val is an Int32 sent as decimal text; SetEventOption sends its val as given text.
        ''' </summary>
        Public Function SetActionOption(ByVal id As Int32, ByVal type As Int32, ByVal val As Int32) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "SetActionOption"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.AddParam("Param2", CType(type, String))
            Tmp.AddParam("Param3", CType(val, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Collects responseN fields as boxed Int64 ids until the marker; Nothing with no fields or
        ''' a rejected reply, and non-numeric text throws InvalidCastException.
        ''' </summary>
        Public Function GetActionIds(ByVal eventID As Int32) As Object()
            Dim retValue() As Object
            Dim Tmp As LoadVars = New LoadVars()
            Tmp.Method = "GetActionIds"
            Tmp.AddParam("Param1", CType(eventID, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            Dim z, y As Int32
            Dim output() As Object
            Dim Response As String
            If CheckError(Tmp) Then
                y = -1
                z = 1
                Tmp.ReadReturn("response" & CType(z, String), Response)
                Do While Response <> "500 Return parameter was not found."
                    y += 1
                    ReDim Preserve output(y)
                    output(y) = CType(Response, Int64)
                    z += 1
                    Tmp.ReadReturn("response" & CType(z, String), Response)
                Loop
                Return output
            End If
            Return retValue
        End Function

        ''' <summary>
        ''' Same loop keeping each field as text; Nothing with no fields or a rejected reply.
        ''' </summary>
        Public Function GetActionInfo(ByVal actionID As Int32) As Object()
            Dim retValue() As Object
            Dim Tmp As LoadVars = New LoadVars()
            Tmp.Method = "GetActionInfo"
            Tmp.AddParam("Param1", CType(actionID, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            Dim z, y As Int32
            Dim output() As Object
            Dim Response As String
            If CheckError(Tmp) Then
                y = -1
                z = 1
                Tmp.ReadReturn("response" & CType(z, String), Response)
                Do While Response <> "500 Return parameter was not found."
                    y += 1
                    ReDim Preserve output(y)
                    output(y) = Response
                    z += 1
                    Tmp.ReadReturn("response" & CType(z, String), Response)
                Loop
                Return output
            End If
            Return retValue
        End Function


#End Region

#Region " Private Functions "

        ''' <summary>
        ''' One-argument form: method name from the request that also holds the reply.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, x.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Two-argument form: fault fields from x, method name from source.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars, ByVal source As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, source.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function


#End Region

    End Class

    ''' <summary>
    ''' Manages named variables on the unit: create, assign, delete, look up by index or name, and
    ''' read or set their properties. Every call builds a fresh LoadVars.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> Public Class Variable_Class
        Public Event [Error](ByVal e As System.EventArgs)
        Private IP As String

        Public Sub New(ByVal ipAddress As String)
            MyBase.New()
            IP = ipAddress
        End Sub

#Region " Utility Methods "

        ''' <summary>
        ''' Name, type, default value, value and persist flag go in Param1..Param5; response1 as
        ''' Int64, -1 when rejected.
        ''' </summary>
        Public Function AddVariable(ByVal name As String, ByVal type As Int32, ByVal defVal As String, ByVal value As String, ByVal persist As Int32) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "AddVariable"
            Tmp.AddParam("Param1", name)
            Tmp.AddParam("Param2", CType(type, String))
            Tmp.AddParam("Param3", defVal)
            Tmp.AddParam("Param4", value)
            Tmp.AddParam("Param5", CType(persist, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1

        End Function

        ''' <summary>
        ''' isExpression goes in Param2 as "1" or "0", the value in Param3; response1 as Boolean,
        ''' False when rejected.
        ''' </summary>
        Public Function AssignVariable(ByVal name As String, ByVal isExpression As Boolean, ByVal value As String) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "AssignVariable"
            Tmp.AddParam("Param1", name)
            If isExpression = True Then
                Tmp.AddParam("Param2", "1")
            Else
                Tmp.AddParam("Param2", "0")
            End If
            Tmp.AddParam("Param3", value)
            ' Sent with explicit "POST"; WriteVariable sends the same remote call with the
            ' two-argument form.
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp, "POST")
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Variable id in Param1; False when rejected.
        ''' </summary>
        Public Function DeleteVariableByID(ByVal id As Int32) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "DeleteVariableById"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Name in Param1; False when rejected.
        ''' </summary>
        Public Function DeleteVariableByName(ByVal name As String) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "DeleteVariableByName"
            Tmp.AddParam("Param1", name)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Remote name GetVariableByIdx; response1 as Int64, -1 when rejected.
        ''' </summary>
        Public Function GetVariableByIndex(ByVal index As Int32) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetVariableByIdx"
            Tmp.AddParam("Param1", CType(index, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1

        End Function

        ''' <summary>
        ''' Sent with explicit "POST"; response1 as Int64, -1 when rejected. ReadVariable relies on
        ''' this to turn a name into an id.
        ''' </summary>
        Public Function GetVariableByName(ByVal varName As String) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetVariableByName"
            ' Unlike every other request here, this one also carries the stored address as a
            ' parameter named IP besides Param1.
            Tmp.AddParam("IP", IP)
            Tmp.AddParam("Param1", varName)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp, "POST")
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1

        End Function


        ''' <summary>
        ''' Variable count, -1 when rejected.
        ''' </summary>
        Public Function GetVariableCount() As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetVariableCount"
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Default value text for an id, "" when rejected; the group and name getters below follow
        ''' the same pattern.
        ''' </summary>
        Public Function GetVariableDefault(ByVal id As Int32) As String
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetVariableDefault"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""
        End Function

        Public Function GetVariableGroup(ByVal id As Int32) As String
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetVariableGroup"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""
        End Function

        Public Function GetVariableName(ByVal id As Int32) As String
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetVariableName"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Persist flag as Int64, -1 when rejected.
        ''' </summary>
        Public Function GetVariablePersist(ByVal id As Int32) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetVariablePersist"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Type code as Int64, -1 when rejected.
        ''' </summary>
        Public Function GetVariableType(ByVal id As Int32) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetVariableType"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Current value text for an id, "" when rejected.
        ''' </summary>
        Public Function GetVariableValue(ByVal id As Int32) As String
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "GetVariableValue"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""
        End Function

        'Equivalent to calling GetVariableValue(GetVariableByName(sName)).
        'VNC Code:
        's = ReadVariable(sName)
        Public Function ReadVariable(ByVal name As String) As Object
            ' Two round trips: name to id, then id to value. If the lookup is rejected, x is -1
            ' and the value request is still sent with id -1, so Error can be raised for each
            ' step. The result is a String returned as Object.
            Dim s As String
            Dim x As Int64
            x = GetVariableByName(name)
            ' CType to Int32 throws OverflowException for an id above Int32.MaxValue.
            s = GetVariableValue(CType(x, Int32))
            Return s
        End Function


        ' Equivalent to AssignVariable(0, sName, sValue).
        ' VNC Code:
        ' ok = WriteVariable(sName,sValue)
        Public Function WriteVariable(ByVal name As String, ByVal value As String) As Boolean
            ' Param2 is fixed at "0", the same value AssignVariable sends for isExpression False,
            ' so the value is stored as plain text.
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "AssignVariable"
            Tmp.AddParam("Param1", name)
            Tmp.AddParam("Param2", "0")
            Tmp.AddParam("Param3", value)
            ' Two-argument sendAndLoad, whereas AssignVariable passes "POST" for the same remote
            ' method.
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function


        ' Sets the properties of a system variable by id.
        ' Similar to calling AssignVariable on a variable, but allows reading of set to nonnumeric variables loaded with a string.
        '
        ' Syntax:
        '
        ' status = SetVariableById([in] varId, [in] name, [in] type,
        '    [in] defVal, [in] value, [in] persist)
        '
        ' Parameters:
        '
        ' varId [in] - Variable id.
        '
        ' name [in] - Text name of the variable.
        '
        ' type [in] - Variables type; valid values as defined in
        ' E_VARIABLE_TYPES section of the System SDK.
        '
        ' defVal [in] - Text value to assign to the variable upon reboot. The
        ' persist value must be true.
        '
        ' value [in] - Text value to assign to the variable.
        '
        ' persist [in] - Boolean value that indicates the type of variable; true
        ' indicates persistent variables.
        '
        ' Remarks:
        '
        '     EVENT_MANAGER_COMMAND_SETVARIABLEBYID = 50
        '
        ' See Also:
        '
        ' ID: 4331 REDIRECT


        Public Function SetVariableByID(ByVal id As Int32, ByVal name As String, ByVal type As Int32, ByVal defVal As String, ByVal value As String, ByVal persist As Int32) As Boolean
            ' Id, name, type, default, value and persist go in Param1..Param6; response1 as
            ' Boolean, False when rejected.
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "SetVariableById"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.AddParam("Param2", name)
            Tmp.AddParam("Param3", CType(type, String))
            Tmp.AddParam("Param4", defVal)
            Tmp.AddParam("Param5", value)
            Tmp.AddParam("Param6", CType(persist, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Same fields as SetVariableByID without the id, so each moves down one parameter number;
        ''' False when rejected.
        ''' </summary>
        Public Function SetVariableByName(ByVal name As String, ByVal type As Int32, ByVal defVal As String, ByVal value As String, ByVal persist As Int32) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "SetVariableByName"
            Tmp.AddParam("Param1", name)
            Tmp.AddParam("Param2", CType(type, String))
            Tmp.AddParam("Param3", defVal)
            Tmp.AddParam("Param4", value)
            Tmp.AddParam("Param5", CType(persist, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Id and group text in Param1 and Param2; False when rejected.
        ''' </summary>
        Public Function SetVariableGroup(ByVal id As Int32, ByVal group As String) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "SetVariableGroup"
            Tmp.AddParam("Param1", CType(id, String))
            Tmp.AddParam("Param2", group)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function


#End Region

#Region " Private Functions "


        ''' <summary>
        ''' One-argument form: method name from the request that also holds the reply.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, x.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Two-argument form: fault fields from x, method name from source.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars, ByVal source As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, source.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Log files on the unit: writing, reading, clearing and enumerating them with FirstFile and
    ''' NextFile. Every call builds a fresh LoadVars.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> Public Class Log_Class
        Public Event [Error](ByVal e As System.EventArgs)
        Private IP As String

        Public Sub New(ByVal ipAddress As String)
            MyBase.New()
            IP = ipAddress
        End Sub

#Region " Utility Methods "

        ' FUNCTION// Log_Write
        ' 
        ' SYNTAX //
        ' Log_Write(FileName,[IsExpression],Buffer) 
        ' Log_Write(FileName,[IsExpression],Buffer,[MaxSize]) 
        ' VNC Code:
        ' bStatus = Log_Write ("C:\Mylogs\log.txt", 0, "data", 128)

        Public Function Write(ByVal FileName As String, ByVal IsExpression As Boolean, ByVal Buffer As String, ByVal MaxSize As Int64) As Boolean
            ' FileName in Param1, the expression flag as "1" or "0" in Param2, Buffer in Param3
            ' and MaxSize in Param4 as decimal text; response1 as Boolean, False when rejected.
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "Log_Write"
            Tmp.AddParam("Param1", FileName)
            If IsExpression Then
                Tmp.AddParam("Param2", "1")
            Else
                Tmp.AddParam("Param2", "0")
            End If
            Tmp.AddParam("Param3", Buffer)
            Tmp.AddParam("Param4", CType(MaxSize, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False

        End Function

        ' Read data from a log file.
        '
        ' Syntax:
        '
        ' value = Log_ReadFile(fileName,maxLength)
        '
        ' Parameters:
        '
        ' fileName [in] - The name of the log file.
        '
        ' maxLength [in] - Maximum length of the data to be read
        '
        ' Returns:
        '
        ' Log data.
        '
        ' Remarks:
        '
        ' EVENT_MANAGER_COMMAND_LOG_READFILE = 75

        Public Function ReadFile(ByVal FileName As String, ByVal MaxLength As Int32) As String
            ' File name and maximum length in Param1 and Param2; returns the log text from
            ' response1, or "" when rejected.
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "Log_ReadFile"
            Tmp.AddParam("Param1", FileName)
            Tmp.AddParam("Param2", CType(MaxLength, String))
            ' Sent with explicit "POST", unlike Write and ClearFile.
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp, "POST")
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""
        End Function


        ' Clears the Log file.
        '
        ' Syntax:
        '
        ' status = Log_ClearFile(filename)
        '
        ' Parameters:
        '
        ' filename [in] - The name of the log file
        '
        ' Returns:
        '
        ' TRUE: if successful
        '
        ' FALSE: if not successful
        '
        ' Remarks:
        '
        ' EVENT_MANAGER_COMMAND_LOG_CLEARFILE = 76

        Public Function ClearFile(ByVal FileName As String) As Boolean
            ' File name in Param1; response1 as Boolean, False when rejected.
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "Log_ClearFile"
            Tmp.AddParam("Param1", FileName)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' The wildcard is optional and sent in Param1 whether given or not; returns response1, or
        ''' "" when rejected.
        ''' </summary>
        Public Function FirstFile(Optional ByVal wildcard As String = "") As String
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "Log_FirstFile"
            Tmp.AddParam("Param1", wildcard)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Same shape as FirstFile with Log_NextFile, so a listing is a FirstFile call followed by
        ''' repeated NextFile calls on the same unit.
        ''' </summary>
        Public Function NextFile(Optional ByVal wildcard As String = "") As String
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "Log_NextFile"
            Tmp.AddParam("Param1", wildcard)
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""
        End Function

#End Region

#Region " Private Functions "

        ''' <summary>
        ''' One-argument form: method name from the request that also holds the reply.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, x.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Two-argument form: fault fields from x, method name from source.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars, ByVal source As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, source.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Telnet traffic through a given network card: sending text or an expression, reading,
    ''' clearing and counting the read buffer. Every call builds a fresh LoadVars.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> Public Class Telnet_Class
        Public Event [Error](ByVal e As System.EventArgs)
        Private IP As String
        Public Sub New(ByVal ipAddress As String)
            MyBase.New()
            IP = ipAddress
        End Sub

#Region " Utility Methods "

        ''' <summary>
        ''' Card, message and wait time in Param1..Param3; response1 as Int64, -1 when rejected.
        ''' </summary>
        Public Function Send(ByVal NetCard As Int64, ByVal Msg As String, ByVal MaxWaitMS As Int64) As Int64
            Dim Tmp As LoadVars = New LoadVars()
            Dim Response As String
            Tmp.Method = "Telnet_Send"
            Tmp.AddParam("Param1", CType(NetCard, String))
            Tmp.AddParam("Param2", Msg)
            Tmp.AddParam("Param3", CType(MaxWaitMS, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Same layout as Send with an expression in Param2; -1 when rejected.
        ''' </summary>
        Public Function SendExpression(ByVal NetCard As Int64, ByVal Expression As String, ByVal MaxWaitMS As Int64) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "Telnet_SendExpression"
            Tmp.AddParam("Param1", CType(NetCard, String))
            Tmp.AddParam("Param2", Expression)
            Tmp.AddParam("Param3", CType(MaxWaitMS, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Card in Param1; returns the read text, or "" when rejected, unlike Serials_Class.Read,
        ''' which returns Nothing in that case.
        ''' </summary>
        Public Function Read(ByVal NetCard As Int64) As String
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "Telnet_Read"
            Tmp.AddParam("Param1", CType(NetCard, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return Response
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Card in Param1; response1 as Boolean, False when rejected.
        ''' </summary>
        Public Function ClearReadBuffer(ByVal NetCard As Int64) As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "Telnet_ClearReadBuffer"
            Tmp.AddParam("Param1", CType(NetCard, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Buffer count as Int64, -1 when rejected.
        ''' </summary>
        Public Function ReadBufferCount(ByVal NetCard As Int64) As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "Telnet_ReadBufferCount"
            Tmp.AddParam("Param1", CType(NetCard, String))
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

#End Region

#Region " Private Functions "

        ''' <summary>
        ''' One-argument form: method name from the request that also holds the reply.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, x.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Two-argument form: fault fields from x, method name from source.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars, ByVal source As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, source.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Switches the unit's buzzer on and off and reads its state; none of these calls take
    ''' parameters.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> Public Class Buzzer_Class
        Public Event [Error](ByVal e As System.EventArgs)
        Private IP As String

        Public Sub New(ByVal ipAddress As String)
            MyBase.New()
            IP = ipAddress
        End Sub

#Region " Utility Methods "

        ''' <summary>
        ''' On is a VB keyword, hence the brackets; response1 as Boolean, False when rejected.
        ''' </summary>
        Public Function [On]() As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "Buzzer_On"
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Mirror of On using Buzzer_Off; False when rejected.
        ''' </summary>
        Public Function Off() As Boolean
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "Buzzer_Off"
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Boolean)
            End If
            Return False
        End Function

        ''' <summary>
        ''' State as Int64 from response1, -1 when rejected.
        ''' </summary>
        Public Function GetState() As Int64
            Dim Tmp As LoadVars = New LoadVars
            Dim Response As String
            Tmp.Method = "Buzzer_GetState"
            Tmp.sendAndLoad("http://" & IP & "/RPC", Tmp)
            If CheckError(Tmp) Then
                Tmp.ReadReturn("response1", Response)
                Return CType(Response, Int64)
            End If
            Return -1
        End Function

#End Region

#Region " Private Functions "

        ''' <summary>
        ''' One-argument form: method name from the request that also holds the reply.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, x.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Two-argument form: fault fields from x, method name from source.
        ''' </summary>
        Private Function CheckError(ByVal x As LoadVars, ByVal source As LoadVars) As Boolean
            Dim Status As String
            'Check for Error
            x.ReadReturn("status", Status)
            If Status = "0" Then
                Dim faultcode As String
                Dim errorCode As String
                Dim extended As String
                x.ReadReturn("faultCode", faultcode)
                x.ReadReturn("response1", errorCode)
                x.ReadReturn("response2", extended)
                Dim er As ErrorArgs = New ErrorArgs(faultcode, source.Method, errorCode, extended)
                RaiseEvent [Error](er)
                Return False
            End If
            Return True
        End Function

#End Region

    End Class

#End Region

#End Region

End Class
