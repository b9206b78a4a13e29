Imports System.Net
Imports System.Text

''' <summary>
''' Test helper: the program's server on loopback (Stuff.Http.ServerUrl points here). It answers
''' Service/GetBetriebsDaten, which LeerDBFuellen asks for the farm's address; every other path
''' gets 404, as from a server that has nothing for it.
''' </summary>
Public NotInheritable Class ProgrammServer
    Implements IDisposable
    Private ReadOnly listener As New HttpListener
    Public ReadOnly Url As String

    Public Sub New(betriebsDaten As String)
        Dim t As New Sockets.TcpListener(IPAddress.Loopback, 0)
        t.Start()
        Dim port = CType(t.LocalEndpoint, IPEndPoint).Port
        t.Stop()
        Url = $"http://127.0.0.1:{port}/api/"
        listener.Prefixes.Add(Url)
        listener.Start()
        Task.Run(Sub()
                     While listener.IsListening
                         Dim ctx As HttpListenerContext
                         Try
                             ctx = listener.GetContext()
                         Catch
                             Exit While
                         End Try
                         Dim body = ""
                         If ctx.Request.Url.AbsolutePath.EndsWith("/Service/GetBetriebsDaten") Then
                             body = "{""success"":true,""data"":" & Newtonsoft.Json.JsonConvert.SerializeObject(betriebsDaten) & "}"
                         Else
                             ctx.Response.StatusCode = 404
                         End If
                         Dim b = Encoding.UTF8.GetBytes(body)
                         ctx.Response.OutputStream.Write(b, 0, b.Length)
                         ctx.Response.Close()
                     End While
                 End Sub)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Close()
    End Sub
End Class
