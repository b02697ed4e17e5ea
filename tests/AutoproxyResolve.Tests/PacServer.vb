' Serves the tests' .pac files over HTTP on 127.0.0.1, on a free port
Public Class PacServer
    Implements IDisposable

    Private ReadOnly Listener As New Net.HttpListener()
    ''' <summary>
    ''' Maps each served request path to its PAC text; it is concurrent because Serve runs on the
    ''' test's thread while Answer runs on the listener's callback threads.
    ''' </summary>
    Private ReadOnly Files As New Concurrent.ConcurrentDictionary(Of String, String)
    Private ReadOnly Port As Integer = FreePort()

    Public Sub New()
        Listener.Prefixes.Add("http://127.0.0.1:" & Port & "/")
        Listener.Start()
        ' Starts the accept loop: each Answer call starts the next BeginGetContext.
        Listener.BeginGetContext(AddressOf Answer, Nothing)
    End Sub

    ' Returns the URL the given .pac text is served at
    Public Function Serve(ByVal Pac As String) As String
        ' A new GUID for each call gives each PAC its own path, so a text is never replaced while
        ' a test still uses it.
        Dim Name As String = "/" & Guid.NewGuid().ToString("N") & ".pac"
        Files(Name) = Pac
        Return "http://127.0.0.1:" & Port & Name
    End Function

    Private Sub Answer(ByVal Result As IAsyncResult)
        Dim Context As Net.HttpListenerContext
        Try
            Context = Listener.EndGetContext(Result)
        Catch ex As Exception
            ' After Dispose closes the listener, EndGetContext throws and the loop ends here.
            Return ' closed
        End Try
        ' The next accept is started before this request is answered, so another request can
        ' arrive while this one is being written.
        Listener.BeginGetContext(AddressOf Answer, Nothing)
        Dim Body() As Byte = Text.Encoding.UTF8.GetBytes(Files(Context.Request.Url.AbsolutePath))
        Context.Response.ContentType = "application/x-ns-proxy-autoconfig"
        Context.Response.OutputStream.Write(Body, 0, Body.Length)
        Context.Response.Close()
    End Sub

    ' A port on 127.0.0.1 that nothing listens on
    Public Shared Function FreePort() As Integer
        ' Port 0 makes the system choose an unused port; stopping the probe frees it again for the
        ' caller.
        Dim Probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Probe.Start()
        FreePort = CType(Probe.LocalEndpoint, Net.IPEndPoint).Port
        Probe.Stop()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Listener.Close()
    End Sub

End Class
