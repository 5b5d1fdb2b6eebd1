Public Class DemoTests
    Inherits BoxTest

    <Fact> Public Sub T6_GetFirmware_ShowsTheBoxVersion()
        Assert.Equal("WaciBox stand-in 1.0", Waci.General.GetFirmwareVersion())
    End Sub
End Class
