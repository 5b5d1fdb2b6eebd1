''' <summary>
''' The controls' own jobs: the WACI control (L1), the error dialog (L2) and UserControl1 (W1).
''' </summary>
Public Class ControlTests
    Inherits BoxTest

    Private Function Wrappers() As Object()
        Return {Waci.Errors, Waci.General, Waci.Network, Waci.Serial, Waci.Relay, Waci.DIO, Waci.AD, Waci.IR,
                Waci.Event_Manager, Waci.Events, Waci.Actions, Waci.Variables, Waci.Logs, Waci.Telnet, Waci.Buzzer}
    End Function

    ''' <summary>
    ''' Setting IPAddress and calling OnLoad must each reconnect and replace all 15 wrappers.
    ''' Connections counts successful probes: one from the BoxTest constructor, a second after the
    ''' switch to the other box, and a third after OnLoad.
    ''' </summary>
    <Fact> Public Sub L1_IPAddressAndLoad_RebuildEveryWrapperOnTheNewBox()
        Dim before() As Object = Wrappers(), oldRelay As WACI.Relay_Class = Waci.Relay
        Using other As New WaciBox.BoxServer(New WaciBox.Box(Folder, ""))
            Waci.IPAddress = "127.0.0.1:" & other.Port
            Assert.Equal(2, Connections)
            ' The comparison goes index by index, so Wrappers must list exactly 15 objects in a
            ' fixed order.
            Assert.All(Enumerable.Range(0, 15), Sub(i) Assert.NotSame(before(i), Wrappers()(i)))
            Assert.True(Waci.Relay.On(4))
            Assert.Equal({0L, 1L}, {oldRelay.GetState(4), Waci.Relay.GetState(4)})
            before = Wrappers()
            ' OnLoad is protected on UserControl, so reflection calls it on the control as the
            ' form would when it loads.
            GetType(UserControl).GetMethod("OnLoad", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Waci, {EventArgs.Empty})
            Assert.Equal(3, Connections)
            Assert.All(Enumerable.Range(0, 15), Sub(i) Assert.NotSame(before(i), Wrappers()(i)))
            Assert.Equal(1, Waci.Relay.GetState(4))
        End Using
    End Sub

    ''' <summary>
    ''' A probe counts as a connection only when it succeeds. A dead port, a bare "status=1" reply
    ''' and a refusing reply all leave the count at 1. Only the refusal raises an Error, and that
    ''' Error names Net_GetIPAddress.
    ''' </summary>
    <Fact> Public Sub L1_Connected_IsRaisedOnlyWhenTheProbeSucceeds()
        Assert.Equal(1, Connections)
        Waci.IPAddress = DeadAddress()
        For Each reply As String In {"status=1", "status=0&faultCode=7&response1=no&response2=why"}
            ' Disposing the Replier closes its listener right after the address is set, so only
            ' the probe made by the setter reaches it.
            Using box As New Replier(reply)
                Waci.IPAddress = box.Address
            End Using
        Next
        Assert.Equal(1, Connections)
        ' Assert.Single also proves that the dead address and the "status=1" reply raised no
        ' Error.
        Assert.Equal("Net_GetIPAddress", Assert.Single(Errors).Method)
        Waci.IPAddress = "127.0.0.1:" & Server.Port
        Assert.Equal(2, Connections)
    End Sub

    ''' <summary>
    ''' In a 113 by 76 paint, the live probe gives a green light and no red. White pixels come from
    ''' the picture, since they vanish with ShowImage off, and dark pixels come from the text.
    ''' </summary>
    <Fact> Public Sub L1_Paint_ShowsPictureAddressAndTheProbesLight()
        Dim live As Bitmap = Paint(Waci)
        Assert.Equal(0, Pixels(live, AddressOf Red))
        Assert.NotEqual(0, Pixels(live, AddressOf Green))
        Assert.NotEqual(0, Pixels(live, AddressOf White))
        Assert.NotEqual(0, Pixels(live, AddressOf Dark))
        ' This returns the first column that holds any dark pixel. First throws if none is found,
        ' so each painted bitmap must show some text.
        Dim leftmost As Func(Of Bitmap, Integer) = Function(picture) Enumerable.Range(0, 113).First(Function(x) Enumerable.Range(0, 76).Any(Function(y) Dark(picture.GetPixel(x, y))))
        Waci.CenterStatus = False
        Assert.True(leftmost(Paint(Waci)) < leftmost(live))
        Waci.ShowImage = False
        Assert.Equal(0, Pixels(Paint(Waci), AddressOf White))
        Waci.IPAddress = DeadAddress()
        Dim dead As Bitmap = Paint(Waci)
        Assert.Equal(0, Pixels(dead, AddressOf Green))
        Assert.NotEqual(0, Pixels(dead, AddressOf Red))
    End Sub

    ''' <summary>
    ''' One call goes through each of the 15 wrappers against a reply that always refuses with fault
    ''' 7. There must be exactly one Error per call, in call order.
    ''' </summary>
    <Fact> Public Sub L1_EveryWrappersError_IsRelayedWithTheFault()
        Using box As New Replier("status=0&faultCode=7&response1=refused&response2=by+the+test")
            Waci.IPAddress = box.Address
            ' Setting the address already probed the refusing Replier and logged its own Error, so
            ' the list is cleared first.
            Errors.Clear()
            Waci.Errors.GetLastErrorCode()
            Waci.General.GetMachineType()
            Waci.Network.GetIPAddress()
            Waci.Serial.Send(1, "x")
            Waci.Relay.On(1)
            Waci.DIO.Read(1)
            Waci.AD.ReadVoltage(1)
            Waci.IR.SendCommand(1, "VCR", "play")
            Waci.Event_Manager.IsEventManagerEnabled()
            Waci.Events.GetEventCount()
            Waci.Actions.GetActionCount(1)
            Waci.Variables.GetVariableCount()
            Waci.Logs.FirstFile()
            Waci.Telnet.Read(1)
            Waci.Buzzer.GetState()
        End Using
        Assert.Equal({"GetLastErrorCode", "GetMachineType", "Net_GetIPAddress", "Serial_Send", "Relay_On", "DIO_Read", "AD_ReadVoltage",
                      "IR_SendCommand", "IsEventManagerEnabled", "GetEventCount", "GetActionCount", "GetVariableCount", "Log_FirstFile",
                      "Telnet_Read", "Buzzer_GetState"}, Errors.Select(Function(e) e.Method))
        ' CStr lets the code compare whatever numeric type ErrorCode has. "by+the+test" must come
        ' back as "by the test", so the plus signs are decoded as spaces.
        Assert.All(Errors, Sub(e) Assert.Equal({"7", "refused", "by the test"}, {CStr(e.ErrorCode), e.Message, e.Description}))
    End Sub

    ''' <summary>
    ''' The descriptor tables are built as a designer would pass them. The protected PreFilter
    ''' methods, called by reflection, must remove the listed names in place and leave IPAddress,
    ''' ShowImage, Error and Connected.
    ''' </summary>
    <Fact> Public Sub L18_Designer_HidesTheListedPropertiesAndEvents()
        Dim properties As New Hashtable(), events As New Hashtable()
        For Each descriptor As ComponentModel.PropertyDescriptor In ComponentModel.TypeDescriptor.GetProperties(Waci)
            properties(descriptor.Name) = descriptor
        Next
        For Each descriptor As ComponentModel.EventDescriptor In ComponentModel.TypeDescriptor.GetEvents(Waci)
            events(descriptor.Name) = descriptor
        Next
        Dim designer As New WACIDesigner()
        For Each filter As String In {"PreFilterProperties", "PreFilterEvents"}
            GetType(WACIDesigner).GetMethod(filter, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(designer, {If(filter.EndsWith("Events"), events, properties)})
        Next
        Assert.False(properties.ContainsKey("Tag") OrElse properties.ContainsKey("Enabled") OrElse properties.ContainsKey("AllowDrop"))
        Assert.True(properties.ContainsKey("IPAddress") AndAlso properties.ContainsKey("ShowImage"))
        Assert.False(events.ContainsKey("DragDrop") OrElse events.ContainsKey("Load") OrElse events.ContainsKey("Validating"))
        Assert.True(events.ContainsKey("Error") AndAlso events.ContainsKey("Connected"))
    End Sub

    ''' <summary>
    ''' Shows the error dialog modally; once it is open, look (which only notes what it sees) reads and
    ''' clicks it.
    ''' </summary>
    Private Shared Function Drive(ByVal message As String, ByVal details As String, ByVal look As Action(Of frmMsgBox)) As DialogResult
        ' ShowError blocks until the dialog closes, so a Windows Forms timer, whose Tick runs
        ' inside the modal message loop, polls every 50 ms for the open frmMsgBox.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                Dim open As frmMsgBox = Application.OpenForms.OfType(Of frmMsgBox)().FirstOrDefault()
                If open Is Nothing Then Exit Sub
                ' The timer stops before look runs, so a later tick cannot act on the same dialog
                ' again or press OK twice.
                timer.Stop()
                look(open)
                ' Clicking OK closes the dialog, which lets ShowError return, giving the
                ' DialogResult that Drive hands back.
                open.cmdOK.PerformClick()
            End Sub
        timer.Start()
        Drive = Dialog.ShowError("Error", message, details)
        timer.Dispose()
    End Function

    ''' <summary>
    ''' The three-line details ("Error code", blank, "Request") make a hidden box 56 high. The first
    ''' click shows it, labels the button "Hide" and grows the form by 66. The second click restores
    ''' "Details" and the starting height.
    ''' </summary>
    <Fact> Public Sub L2_ShowError_TogglesDetailsAndClosesWithOK()
        Dim seen As New List(Of Object)
        Dim result As DialogResult = Drive("Log_ReadFile failed." & vbCrLf & vbCrLf & "log file 'logname' does not exist",
                                           "Error code: 4" & vbCrLf & vbCrLf & "Request: Param1=logname",
            Sub(box)
                Dim height As Integer = box.Height
                seen.AddRange({box.Text, box.lblMessage.Text.StartsWith("Log_ReadFile failed."), box.txtDetails.Visible, box.txtDetails.Height})
                For Each click As Integer In {1, 2}
                    box.cmdDetails.PerformClick()
                    seen.AddRange({box.cmdDetails.Text, box.txtDetails.Visible, box.Height - height})
                Next
            End Sub)
        Assert.Equal(DialogResult.OK, result)
        Assert.Equal({"Error", True, False, 56, "Hide", True, 66, "Details", False, 0}, seen)
    End Sub

    <Fact> Public Sub L2_Sizes_FollowTheMessageAndTheDetailLines()
        Dim heights As New List(Of Integer), bars As New List(Of ScrollBars), buttons As New List(Of Boolean), forms As New List(Of Integer)
        For lines As Integer = 0 To 10
            ' Only the run with eight detail lines gets a ten-line message, so forms(8) can show
            ' the form growing with the message.
            Drive(String.Join(vbCrLf, Enumerable.Repeat("message", If(lines = 8, 10, 1))), String.Join(vbCrLf, Enumerable.Repeat("detail", lines)),
                Sub(box)
                    heights.Add(box.txtDetails.Height)
                    bars.Add(box.txtDetails.ScrollBars)
                    buttons.Add(box.cmdDetails.Visible)
                    forms.Add(box.Height)
                End Sub)
        Next
        ' The details box height goes 0, 22, 40, then 16 more per line up to 136 at eight lines,
        ' and stays at 136 once a vertical scrollbar appears at nine lines.
        Assert.Equal({0, 22, 40, 56, 72, 88, 104, 120, 136, 136, 136}, heights)
        Assert.Equal(Enumerable.Repeat(ScrollBars.None, 9).Concat({ScrollBars.Vertical, ScrollBars.Vertical}), bars)
        ' The Details button is hidden only when the details text is empty.
        Assert.Equal({False}.Concat(Enumerable.Repeat(True, 10)), buttons)
        Assert.Equal(forms(0), forms(1))
        Assert.True(forms(8) > forms(1))
    End Sub

    <Fact> Public Sub W1_UserControl1_PaintsPictureAddressAndDotAndRepaintsOnChange()
        Dim control As New WACIControl.UserControl1()
        Dim first As Bitmap = Paint(control)
        Assert.NotEqual(0, Pixels(first, AddressOf Green))
        Assert.NotEqual(0, Pixels(first, AddressOf White))
        Assert.NotEqual(0, Pixels(first, AddressOf Dark))
        Dim repaints As Integer
        ' Reading Handle creates the window. Invalidate raises no Invalidated event before a
        ' handle exists, so without this line the count would stay 0.
        Dim handle As IntPtr = control.Handle
        AddHandler control.Invalidated, Sub(sender, e) repaints += 1
        control.IPAddress = "1.1.1.1"
        control.Hostname = "box"
        control.CenterStatus = False
        control.ShowImage = False
        ' Each of the four setters must invalidate exactly once.
        Assert.Equal(4, repaints)
        Dim second As Bitmap = Paint(control)
        Assert.Equal(0, Pixels(second, AddressOf White))
        Assert.True(Pixels(second, AddressOf Dark) < Pixels(first, AddressOf Dark))
        control.Dispose()
    End Sub
End Class
