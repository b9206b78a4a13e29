Imports System.Net

''' <summary>
''' Test helper: an HTTP server on loopback that records each request (path and form body) and
''' answers with the given text.
''' </summary>
Public NotInheritable Class Loopback
    Implements IDisposable
    ''' <summary>
    ''' Serves HTTP on a free loopback port for a test: the constructor binds the port, then a
    ''' background task takes each request, queues its path and body in Anfragen and writes the
    ''' fixed answer as UTF-8. Dispose closes the listener, which ends that task.
    ''' </summary>
    Private ReadOnly listener As New HttpListener
    Public ReadOnly Url As String
    Public ReadOnly Anfragen As New Concurrent.ConcurrentQueue(Of (Pfad As String, Inhalt As String))

    Public Sub New(antwort As String)
        ' Port 0 makes the system pick a free port; the socket is stopped at once so HttpListener
        ' can take that port.
        Dim t As New Sockets.TcpListener(IPAddress.Loopback, 0)
        t.Start()
        Dim port = CType(t.LocalEndpoint, IPEndPoint).Port
        t.Stop()
        Url = $"http://127.0.0.1:{port}/"
        listener.Prefixes.Add(Url)
        listener.Start()
        Task.Run(Sub()
                     While listener.IsListening
                         Dim ctx As HttpListenerContext
                         Try
                             ' Blocks until a request arrives; after Dispose it throws, and that
                             ' ends the loop.
                             ctx = listener.GetContext()
                         Catch
                             Exit While
                         End Try
                         Using r As New IO.StreamReader(ctx.Request.InputStream)
                             Anfragen.Enqueue((ctx.Request.Url.PathAndQuery, r.ReadToEnd))
                         End Using
                         Dim b = Text.Encoding.UTF8.GetBytes(antwort)
                         ctx.Response.OutputStream.Write(b, 0, b.Length)
                         ctx.Response.Close()
                     End While
                 End Sub)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Close()
    End Sub
End Class
