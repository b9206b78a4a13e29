' Calls a web API over HTTP. GetBearer logs in by posting the UserName and PassWort properties as
' JSON and takes the token field from the reply. GetBetriebe sends that token as a Bearer header
' in a GET and returns the raw response body. Callers set both credential properties first.
' Problems are reported as marker strings ("Nix", "Fehler", "Kein Betrieb"), while GetResponse
' raises WebException for error status codes, so those propagate to the caller.
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json
Public Class ProFluraWebClient

    ''' <summary>
    ''' Each endpoint path is appended to this base address.
    ''' </summary>
    Dim baseURL = "https://api.proflura.net/api/"

    ''' <summary>
    ''' Its property names become the JSON keys userName and password in the login body.
    ''' </summary>
    Private Class Login
        Public Property userName As String
        Public Property password As String
    End Class

    Public Property PassWort As String
    Public Property UserName As String

    Public Function GetBearer() As String
        Dim target As Uri = New Uri(baseURL & "Authentication/login")

        Dim Token As String = ""

        Dim encoding As UTF8Encoding = New UTF8Encoding(False)

        Dim req As WebRequest = WebRequest.Create(target)

        req.ContentType = "application/json"
        req.Method = "POST"

        Dim Login = New Login

        Login.password = PassWort
        Login.userName = UserName

        Dim json As String = JsonConvert.SerializeObject(Login)

        Dim postData As String = json
        ' ContentLength must equal the encoded byte count. The body is sent as UTF-8 without a
        ' byte order mark.
        Dim byteData As Byte() = encoding.GetBytes(postData)

        req.ContentLength = byteData.Length

        Dim postStream As IO.Stream = req.GetRequestStream()
        postStream.Write(byteData, 0, byteData.Length)

        postStream.Close()

        Using response As HttpWebResponse = CType(req.GetResponse(), HttpWebResponse)
        If response.StatusCode = HttpStatusCode.OK Then

            ' Get the response stream.  
            Dim reader As IO.StreamReader = New IO.StreamReader(response.GetResponseStream)

            ' Read the whole contents and return as a string 
            Token = reader.ReadToEnd()

            ' The body is parsed as a generic key/value object, and Item throws
            ' KeyNotFoundException if the reply has no token key.
            Dim tokenresult = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Token)

            Token = tokenresult.Item("token")

        Else
            ' GetBetriebe checks for this marker to report a failed login.
            Token = "Nix"
        End If
        End Using

        Return Token

    End Function

    Public Function GetBetriebe() As String

        ' A new login runs on every call because the token is not cached.
        Dim Token As String = GetBearer()

        ' Token is Nothing when the login reply carries a null token value.
        If Token IsNot Nothing Then

            If Token = "Nix" Then
                Return "Fehler"
            Else

                Dim target As Uri = New Uri(baseURL & "Betrieb/Betriebe")

                Dim DeviceOption As String = ""

                Dim encoding As ASCIIEncoding = New ASCIIEncoding()


                Dim req As WebRequest = WebRequest.Create(target)

                req.ContentType = "application/json"
                req.Method = "GET"

                req.Headers("Authorization") = "Bearer " & Token


                Using response As HttpWebResponse = CType(req.GetResponse(), HttpWebResponse)
                If response.StatusCode = HttpStatusCode.OK Then

                    ' Get the response stream.  
                    Dim reader As IO.StreamReader = New IO.StreamReader(response.GetResponseStream)

                    ' Read the whole contents and return as a string 
                    DeviceOption = reader.ReadToEnd()

                    ' The body is returned unparsed, so the caller must decode the JSON.
                    Return DeviceOption
                Else
                    Return "Kein Betrieb"
                End If
                End Using

            End If

        Else
            Return "Fehler"
        End If

    End Function

End Class
