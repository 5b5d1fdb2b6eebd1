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
    Protected Connections As Integer

    Public Sub New()
        AddHandler Waci.Error, Sub(sender, e) Errors.Add(e)
        AddHandler Waci.Connected, Sub(sender, e) Connections += 1
        Waci.IPAddress = "127.0.0.1:" & Server.Port
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Dispose()
        Waci.Dispose()
        Directory.Delete(Folder, True)
    End Sub

    ''' <summary>
    ''' A loopback address where nothing listens.
    ''' </summary>
    Public Shared Function DeadAddress() As String
        Return "127.0.0.1:" & WaciBox.BoxServer.FreePort()
    End Function

    ''' <summary>
    ''' The control painted into a bitmap, never shown.
    ''' </summary>
    Protected Shared Function Paint(ByVal control As Control) As Bitmap
        control.Size = New Size(113, 76)
        Paint = New Bitmap(113, 76)
        control.DrawToBitmap(Paint, New Rectangle(0, 0, 113, 76))
    End Function

    Protected Shared Function Pixels(ByVal picture As Bitmap, ByVal match As Func(Of Color, Boolean)) As Integer
        For x As Integer = 0 To picture.Width - 1
            For y As Integer = 0 To picture.Height - 1
                If match(picture.GetPixel(x, y)) Then Pixels += 1
            Next
        Next
    End Function

    Protected Shared Function Green(ByVal c As Color) As Boolean
        Return c.R = 0 AndAlso c.G = 128 AndAlso c.B = 0
    End Function

    Protected Shared Function Red(ByVal c As Color) As Boolean
        Return c.R = 255 AndAlso c.G = 0 AndAlso c.B = 0
    End Function

    Protected Shared Function White(ByVal c As Color) As Boolean
        Return c.R = 255 AndAlso c.G = 255 AndAlso c.B = 255
    End Function

    Protected Shared Function Dark(ByVal c As Color) As Boolean
        Return c.R < 90 AndAlso c.G < 90 AndAlso c.B < 90
    End Function
End Class

''' <summary>
''' A listener on a free loopback port that gives every request the same reply, for replies that the
''' box stand-in never sends.
''' </summary>
Public Class Replier
    Implements IDisposable

    Public ReadOnly Address As String
    Private ReadOnly Listener As New Net.HttpListener()

    Public Sub New(ByVal reply As String)
        Address = BoxTest.DeadAddress()
        Listener.Prefixes.Add("http://" & Address & "/")
        Listener.Start()
        Dim serve As New Threading.Thread(
            Sub()
                Try
                    Do
                        Dim context As Net.HttpListenerContext = Listener.GetContext()
                        Dim bytes() As Byte = Text.Encoding.ASCII.GetBytes(reply)
                        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
                        context.Response.Close()
                    Loop
                Catch ex As Exception
                End Try
            End Sub)
        serve.IsBackground = True
        serve.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Listener.Close()
    End Sub
End Class
