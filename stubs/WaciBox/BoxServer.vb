' A stand-in for the WACI box, not the device: it answers POST /RPC as the box does, with the state
' that Box keeps, so the demo and the tests can run without a box. Started as a program, or by the
' tests in-process on a free loopback port.
Public Class BoxServer
    Implements IDisposable

    Public ReadOnly Box As Box
    Public ReadOnly Port As Integer
    Private ReadOnly Listener As New HttpListener()

    ''' <summary>
    ''' Port 0 takes a free one. The wildcard host also answers the proxy form of the request line
    ''' ("POST http://ADDRESS/RPC") that a client sends through http_proxy.
    ''' </summary>
    Public Sub New(ByVal box As Box, Optional ByVal port As Integer = 0)
        Me.Box = box
        Me.Port = If(port = 0, FreePort(), port)
        Listener.Prefixes.Add("http://*:" & Me.Port & "/")
        Listener.Start()
        Listener.BeginGetContext(AddressOf Accept, Nothing)
    End Sub

    ''' <summary>
    ''' A loopback port that nothing listens on now.
    ''' </summary>
    Public Shared Function FreePort() As Integer
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
    End Function

    Private Sub Accept(ByVal result As IAsyncResult)
        Dim context As HttpListenerContext
        Try
            context = Listener.EndGetContext(result)
            Listener.BeginGetContext(AddressOf Accept, Nothing)
        Catch ex As Exception
            Exit Sub ' stopped
        End Try
        Dim reply As String = ""
        If context.Request.HttpMethod = "POST" AndAlso context.Request.Url.AbsolutePath = "/RPC" Then
            Dim fields As New Dictionary(Of String, String)
            For Each pair As String In New StreamReader(context.Request.InputStream, Encoding.ASCII).ReadToEnd().Split("&"c)
                Dim i As Integer = pair.IndexOf("="c)
                If i > 0 Then fields(pair.Substring(0, i)) = WebUtility.UrlDecode(pair.Substring(i + 1))
            Next
            reply = Box.Answer(fields, context.Request.Url.Host)
        Else
            context.Response.StatusCode = 404
        End If
        Dim bytes() As Byte = Encoding.ASCII.GetBytes(reply)
        context.Response.ContentType = "application/x-www-form-urlencoded"
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Listener.Close()
    End Sub

    ''' <summary>
    ''' WaciBox PORT [FOLDER [PASSWORD]]: log files live in FOLDER (mail in its outbox folder).
    ''' </summary>
    Public Shared Sub Main(ByVal args() As String)
        If args.Length < 1 Then
            Console.WriteLine("usage: WaciBox PORT [FOLDER [PASSWORD]]")
            Exit Sub
        End If
        Dim folder As String = If(args.Length > 1, args(1), Path.Combine(Path.GetTempPath(), "waci-box"))
        Dim server As New BoxServer(New Box(folder, If(args.Length > 2, args(2), "")), CInt(args(0)))
        Console.WriteLine("WACI stand-in on port " & server.Port & ", logs in " & folder)
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Class
