<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test gets its own box stand-in on a free loopback port, with an empty log folder, and a WACI
''' control whose IPAddress points at it before anything else; the control's Error events are kept.
''' </summary>
Public MustInherit Class BoxTest
    Implements IDisposable

    Protected ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "waci-test-" & Guid.NewGuid().ToString("N"))
    Protected ReadOnly Server As New WaciBox.BoxServer(New WaciBox.Box(Folder, "secret"))
    Protected ReadOnly Waci As New Jalvivex.WACI()
    Protected ReadOnly Errors As New List(Of Jalvivex.WACI.ErrorArgs)

    Public Sub New()
        AddHandler Waci.Error, Sub(sender, e) Errors.Add(e)
        Waci.IPAddress = "127.0.0.1:" & Server.Port
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Dispose()
        Waci.Dispose()
        Directory.Delete(Folder, True)
    End Sub
End Class
