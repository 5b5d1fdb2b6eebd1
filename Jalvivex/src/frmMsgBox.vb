Public Class frmMsgBox

#Region "    Properties"
    Public Property Title() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            Me.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' The form is sized from Message and Details only in Load, so set both before showing it;
    ''' later changes do not resize the form.
    ''' </summary>
    Public Property Message() As String
        Get
            Return lblMessage.Text
        End Get
        Set(ByVal Value As String)
            lblMessage.Text = Value
        End Set
    End Property

    Public Property Details() As String
        Get
            Return txtDetails.Text
        End Get
        Set(ByVal NewVal As String)
            txtDetails.Text = NewVal
        End Set
    End Property
#End Region

    Private Sub cmdDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDetails.Click
        Select Case cmdDetails.Text
            Case "Details"
                cmdDetails.Text = "Hide"
                txtDetails.Visible = True
                ' Whether the panel is shown is kept only in the button caption, so these captions
                ' must match the Case labels. Hide subtracts the same Height plus 10 that Details
                ' added, so txtDetails.Height must not change while the panel is open.
                Me.Height = Me.Height + _
                                txtDetails.Height + 10
            Case "Hide"
                Me.Height = Me.Height - _
                                txtDetails.Height - 10
                txtDetails.Visible = False
                cmdDetails.Text = "Details"
        End Select
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Setting DialogResult closes a form shown with ShowDialog.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub frmMsgBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim txtHeight As Integer
        Dim buffer As Integer

        'start with the space between the bottom of the details box and
        'the bottom of the form.
        Dim lngHeight As Integer = Me.Height - _
        (txtDetails.Top + txtDetails.Height)

        'create a temporary graphics object and get the font
        'and size to see how many lines we'll need for the message.
        'this will be based on the width off the lblMessage, so
        'set the autosize property to false.
        Dim tmpGraphics As System.Drawing.Graphics = Me.CreateGraphics
        ' This width is read while AutoSize is still on, so the text wraps at the label's natural
        ' width.
        Dim width As Integer = lblMessage.Width
        Dim newHeight As Integer
        lblMessage.AutoSize = False
        newHeight = tmpGraphics.MeasureString(lblMessage.Text, _
                    lblMessage.Font, width).Height
        tmpGraphics.Dispose()

        'now we know how tall the message is, set the label's
        'height and size the form to whichever is bigger: the height of the buttons
        '(cmdDetails) or the height of the message, then restore the
        lblMessage.Height = newHeight
        ' Example: buttons end at 35 + 23 = 58, so a 30-high message at top 8 (ending at 38) still
        ' gives 58.
        If lblMessage.Top + newHeight <= cmdDetails.Top + cmdDetails.Height Then
            buffer = cmdDetails.Top + cmdDetails.Height
        Else
            buffer = lblMessage.Top + lblMessage.Height
        End If
        Me.Height = buffer + lngHeight
        'width.
        lblMessage.Width = width
        Me.Width = lblMessage.Left + lblMessage.Width + 96

        'now set the height and visibility of the txtDetails
        'based on how many lines are in it.
        Dim iLines As Integer = txtDetails.Lines.Length
        txtDetails.ScrollBars = ScrollBars.None
        Select Case iLines
            Case Is < 1
                txtHeight = 0
            Case Is = 1
                txtHeight = 22
            Case Is = 2
                txtHeight = 40
            Case Is = 3
                txtHeight = 56
            Case Is = 4
                txtHeight = 72
            Case Is = 5
                txtHeight = 88
            Case Is = 6
                txtHeight = 104
            Case Is = 7
                txtHeight = 120
            Case Is >= 8
                txtHeight = 136
                If iLines > 8 Then
                    'add a scroll bar
                    txtDetails.ScrollBars = ScrollBars.Vertical
                End If
        End Select
        txtDetails.Height = txtHeight
        'FINALLY, place the details box above the bottom margin of the form.
        txtDetails.Top = Me.Height - lngHeight - txtDetails.Height

        ' With no details the button is hidden, so an empty panel can never be opened.
        If txtDetails.Text = "" Then
            cmdDetails.Visible = False
        End If

        'play a system sound for an alert.
        Beep()
    End Sub

End Class
