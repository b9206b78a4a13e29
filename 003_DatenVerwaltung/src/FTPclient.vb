' Uploads a local file by FTP over TLS to a fixed server folder, naming the remote file after
' Betrieb, and raises Progress after each chunk written.
Imports System.Net
Imports System.IO
Imports System.Threading.Tasks
Public Class FTPclient
    Private HostName As String = "ftp://ftp.support.example/httpdocs/Kundendienst/Datenbanken"
    Private UserName As String = "ftpuser"
    Private UserPWD As String = "<FTP-PASSWORD>"
    Public Betrieb As Integer
    Public Delegate Sub ProgressEventHandler(Aktuell As Integer, Progress As Integer)
    Public Event Progress As ProgressEventHandler

    Public Async Function DateiÜbertragenProgress(Pfad As String) As Task(Of Boolean)

        ' Betrieb must be set first: with Betrieb 42 the target is the folder URL plus "/42.zip".
        Dim request As FtpWebRequest = WebRequest.Create(HostName + "/" + CStr(Betrieb) + ".zip")

        request.Method = WebRequestMethods.Ftp.UploadFile
        request.EnableSsl = True
        request.Credentials = New NetworkCredential(UserName, UserPWD)
        Using str As System.IO.Stream = File.OpenRead(Pfad)
            Using ftp_stream = request.GetRequestStream
                Dim bytesRead As Integer

                Do
                    ' A VB array bound of 10240 gives 10241 bytes per chunk.
                    Dim bytes(10240) As Byte
                    Dim out = str.Read(bytes, 0, bytes.Length)
                    bytesRead = out

                    If bytesRead > 0 Then
                        Await ftp_stream.WriteAsync(bytes, 0, bytesRead)
                        RaiseEvent Progress(str.Position, str.Length)

                    End If
                Loop While bytesRead > 0
            End Using
        End Using

        ' Errors surface as exceptions, so a returned result is always True.
        Return True

    End Function



End Class
