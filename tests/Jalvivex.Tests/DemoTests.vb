''' <summary>
''' The demo's jobs T0 to T10, through the calls that Form1 makes, on a control pointed at the box.
''' </summary>
Public Class DemoTests
    Inherits BoxTest

    <Fact> Public Sub T0_Start_ProbesGreenAndSendsTheLoadTimeData()
        Assert.NotEqual(0, Pixels(Paint(Waci), AddressOf Green))
        Assert.True(Waci.IR.SendData(1, "0000", "0000"))
        Assert.Empty(Errors)
    End Sub

    <Fact> Public Sub T1_Serial_ReachesPort1()
        ' Send returns 6, the length of "string", and port 1 reads the same text back.
        Assert.Equal(6, Waci.Serial.Send(1, "string"))
        Assert.Equal("string", Waci.Serial.Read(1))
    End Sub

    <Fact> Public Sub T2_RunEvent_CarriesOutMyEvent()
        Assert.True(Waci.Events.TriggerEventByName("myEvent"))
        Assert.Equal(1, Waci.Relay.GetState(1))
    End Sub

    <Fact> Public Sub T3_IR_SendsTheStoredCommand()
        Assert.True(Waci.IR.SendCommand(1, "VCR", "play"))
        Assert.Empty(Errors)
    End Sub

    <Fact> Public Sub T4_Relay_PulsesOnThenOff()
        Dim seen As Long
        ' The watcher uses its own EventMgr_Class on the same address and blocks for up to 5000.
        ' The one-second sleep lets it start waiting before the relay pulses, and seen must be 1
        ' after the On and Off.
        Dim watcher As New Threading.Thread(Sub() seen = New Jalvivex.WACI.EventMgr_Class(Waci.IPAddress).WaitOnChangeEvent(1, 5000))
        watcher.Start()
        Threading.Thread.Sleep(1000)
        Assert.True(Waci.Relay.On(1))
        Assert.True(Waci.Relay.Off(1))
        watcher.Join()
        Assert.Equal(1, seen)
        Assert.Equal(0, Waci.Relay.GetState(1))
    End Sub

    <Fact> Public Sub T5_ReadLog_ShowsTheFirst30Characters()
        ' The log line holds %, &, = and +, so comparing the first 30 characters, which run up to
        ' "then ", shows these survive the reply's decoding.
        File.WriteAllText(Path.Combine(Folder, "logname"), "load 50% & rising = 1+1, then the rest of the line")
        Assert.Equal("load 50% & rising = 1+1, then ", Waci.Logs.ReadFile("logname", 30))
    End Sub

    <Fact> Public Sub T6_GetFirmware_ShowsTheBoxVersion()
        Assert.Equal("WaciBox stand-in 1.0", Waci.General.GetFirmwareVersion())
    End Sub

    <Fact> Public Sub T7_GetVar_ShowsMyVariable()
        Assert.Equal("0", Waci.Variables.ReadVariable("myVariable"))
    End Sub

    <Fact> Public Sub T8_SetVar_StoresTheTextAlsoWhenEmpty()
        Assert.True(Waci.Variables.WriteVariable("myVariable", "42"))
        Assert.Equal("42", Waci.Variables.ReadVariable("myVariable"))
        ' Text with &, =, space, + and % round-trips, and so does the empty string.
        Assert.True(Waci.Variables.WriteVariable("myVariable", "a&b=c d+1%"))
        Assert.Equal("a&b=c d+1%", Waci.Variables.ReadVariable("myVariable"))
        Assert.True(Waci.Variables.WriteVariable("myVariable", ""))
        Assert.Equal("", Waci.Variables.ReadVariable("myVariable"))
    End Sub

    <Fact> Public Sub T9_DIORead_ShowsPort1()
        Assert.Equal(1, Waci.DIO.Read(1))
    End Sub

    <Fact> Public Sub T10_RefusedCall_RaisesErrorWithTheFault()
        ' The fresh log folder has no "logname", so the box refuses with fault 4. ReadFile returns
        ' "" and raises one Error that lists both parameters.
        Assert.Equal("", Waci.Logs.ReadFile("logname", 30))
        Dim e As Jalvivex.WACI.ErrorArgs = Assert.Single(Errors)
        Assert.Equal(4, e.ErrorCode)
        Assert.Equal("Log_ReadFile", e.Method)
        Assert.Equal("log file 'logname' does not exist", e.Message)
        Assert.Equal("Request: Param1=logname, Param2=30", e.Description)
    End Sub
End Class
