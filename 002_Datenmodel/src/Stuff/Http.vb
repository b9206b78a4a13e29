Imports System.Net
Imports System.Text
Imports System.IO
Imports Newtonsoft.Json

Namespace Stuff
Public Module Http

    ''' <summary>
    ''' Get2 sends GET without a body, post sends a JSON body, xwwwform sends a form-encoded body.
    ''' </summary>
    Private Enum Method As Integer
        Get2
        post
        xwwwform
    End Enum

    ''' <summary>
    ''' Adresse des Programmservers, aus der Einstellung ProFluraServerUrl der Programmkonfiguration
    ''' </summary>
    Public Property ServerUrl As String = If(System.Configuration.ConfigurationManager.AppSettings("ProFluraServerUrl"), "https://server.example/api/")

    ''' <summary>
    ''' Adresse des Datenaustauschportals, aus der Einstellung AgriRouterUrl der Programmkonfiguration
    ''' </summary>
    Public Property AgriRouterUrl As String = If(System.Configuration.ConfigurationManager.AppSettings("AgriRouterUrl"), "https://portal.example/")

    ''' <summary>
    ''' Plain concatenation, so url is a path relative to ServerUrl, e.g. "Authentication".
    ''' </summary>
    Private Function getDorreTecServerUrl(url As String) As String
        Return ServerUrl & url
    End Function

    ''' <summary>
    ''' Runs the blocking getHttp on the thread pool; there is no cancellation.
    ''' </summary>
    Public Function getHttpAsync(url As String, data As Dictionary(Of String, String), Optional dorreTecServer As Boolean = True, Optional token As String = Nothing) As Task(Of HttpResult)
        Return Task.Run(Function() getHttp(url, data, dorreTecServer, token))
    End Function

    ''' <summary>
    ''' data becomes an escaped query string, so url itself must not already carry one.
    ''' </summary>
    Public Function getHttp(url As String, Optional data As Dictionary(Of String, String) = Nothing, Optional dorreTecServer As Boolean = True, Optional token As String = Nothing) As HttpResult
        If data IsNot Nothing Then
            url += "?" & _getUrlString(data)
        End If
        Return _getHttp(String.Format("{0}", url), Method.Get2, token, "", dorreTecServer)
    End Function

    Public Function postHttp(url As String, data As Dictionary(Of String, String), Optional dorreTecServer As Boolean = True, Optional token As String = Nothing) As HttpResult
        ' The dictionary is sent as a JSON object; Nothing gives an empty body, which _getHttp
        ' then does not write.
        Return _getHttp(url, Method.post, token, If(data Is Nothing, "", JsonConvert.SerializeObject(data)), dorreTecServer)
    End Function

    Public Function postHttp(url As String, data As String, Optional dorreTecServer As Boolean = True, Optional token As String = Nothing) As HttpResult
        Return _getHttp(url, Method.post, token, data, dorreTecServer)
    End Function

    ''' <summary>
    ''' Sets pcName in the caller's dictionary. Returns a tuple with a Nothing config on a failed
    ''' request, but Nothing itself when the reply has no token; on success the token is stored in
    ''' Daten.Instance.httpToken, which _getHttp sends with every later server request.
    ''' </summary>
    Public Function getAuthentication(data As Dictionary(Of String, String)) As Tuple(Of DorreTecConfiguration, HttpResult)
        data("pcName") = Environment.MachineName
        Dim result As HttpResult = postHttp("Authentication", data)
        If result.status <> HttpStatus.ok Then
            Return New Tuple(Of DorreTecConfiguration, HttpResult)(Nothing, result)
        End If

        Dim config As New DorreTecConfiguration()
        config.fromJson(result.data)
        If config.Token = "" Then
            Return Nothing
        End If

        Daten.Instance.httpToken = config.Token
        Return New Tuple(Of DorreTecConfiguration, HttpResult)(config, result)
    End Function

    Public Function getHttpAgriRouter(url As String, Optional data As Dictionary(Of String, String) = Nothing, Optional token As String = Nothing) As HttpResult
        ' "?" is always appended, so a call without data ends the URL with an empty query.
        Return _getHttp($"{AgriRouterUrl}{url}?{_getUrlString(data)}", Method.Get2, token, "", False)
    End Function

    Public Function xWwwFormHttpAgriRouter(url As String, data As Dictionary(Of String, String), Optional token As String = Nothing) As HttpResult
        ' The form body uses _getXWWWstring, which does not escape keys or values.
        Return _getHttp($"{AgriRouterUrl}{url}", Method.xwwwform, token, _getXWWWstring(data), False)
    End Function

    ''' <summary>
    ''' Expects a JSON object with data, message, fehlerId and success; status becomes ok only when
    ''' success is True, anything else stays fehler and is logged. Unparsable text gives a fehler
    ''' result with a fixed fehlerId.
    ''' </summary>
    Private Function _parseServerData(data As String) As HttpResult
        Try

            Dim data2 As New Dictionary(Of String, Object)()
            ' Newtonsoft leaves nested JSON as token objects, so a nested data value reaches
            ' result.data as its JSON text.
            data2 = JsonConvert.DeserializeObject(data, data2.GetType())
            Dim result As New HttpResult("", "", 0, HttpStatus.fehler)
            If getMapData(data2, "data") IsNot Nothing Then
                result.data = getMapData(data2, "data")
            End If
            If getMapData(data2, "message") IsNot Nothing Then
                result.message = getMapData(data2, "message")
            End If
            If getMapData(data2, "fehlerId") IsNot Nothing Then
                ' A fehlerId that is not an integer leaves 0.
                Integer.TryParse(getMapData(data2, "fehlerId"), result.fehlerId)
            End If
            If data2.ContainsKey("success") AndAlso data2("success") = True Then
                result.status = HttpStatus.ok
            End If

            If result.status = HttpStatus.fehler Then
                Print.Fehler($"Stuff -> Http -> parseServerData -> fehlerId: {result.fehlerId}, message: {If(result.message Is Nothing, "null", result.message)}")
            End If

            Return result
        Catch ex As Exception
            Print.Fehler("Stuff -> Http -> _parseServerData")
            Print.Fehler(ex.ToString())
            Return New HttpResult("", "Stuff -> Http -> parseServerData: konnte Serverdaten nicht parsen", 70000000, HttpStatus.fehler)
        End Try
    End Function

    ''' <summary>
    ''' Nothing for a missing key or a JSON null, otherwise the value's ToString.
    ''' </summary>
    Private Function getMapData(data2 As Dictionary(Of String, Object), name As String) As String
        Return If(data2.ContainsKey(name) AndAlso data2(name) IsNot Nothing, data2(name).ToString(), Nothing)
    End Function

    ''' <summary>
    ''' Escapes keys and values, with Nothing values sent as empty; e.g. {"a b": "x&amp;y"} gives
    ''' "a%20b=x%26y", and an empty dictionary gives "".
    ''' </summary>
    Private Function _getUrlString(data As Dictionary(Of String, String)) As String
        If data Is Nothing Then
            Return ""
        End If
        Dim result As String = ""
        Dim first As Boolean = True
        For Each d In data
            If Not first Then result &= "&"
            result &= Uri.EscapeDataString(d.Key) & "=" & Uri.EscapeDataString(If(d.Value, ""))
            first = False
        Next

        Return result
    End Function

    ''' <summary>
    ''' With dorreTecServer, url is prefixed with ServerUrl and the token argument is replaced by
    ''' the stored token. Any exception, including HTTP error statuses that GetResponse raises as
    ''' WebException, returns keinInternet with no data.
    ''' </summary>
    Private Function _getHttp(url As String, requestMethod As Method, token As String, data As String, dorreTecServer As Boolean) As HttpResult
        If data Is Nothing Then
            data = ""
        End If

        If dorreTecServer Then
            url = getDorreTecServerUrl(url)
            token = Daten.Instance.httpToken
        End If

        Try
            Dim Request = CType(WebRequest.Create(New Uri(url)), HttpWebRequest)
            If Not String.IsNullOrWhiteSpace(token) Then
                Request.Headers.Add("Authorization", $"Bearer {token}")
            End If
            Request.Method = If(requestMethod = Method.Get2, "GET", "POST")
            If Not requestMethod = Method.Get2 Then
                Request.ContentType = If(requestMethod = Method.post, "application/json", "application/x-www-form-urlencoded")


                '@ Write to request stream
                If data <> "" Then
                    If requestMethod = Method.post Then
                        ' The JSON body is sent as UTF-8; the form body goes as ASCII, where
                        ' non-ASCII characters become '?'.
                        Dim byteArray As Byte() = New UTF8Encoding().GetBytes(data)
                        Dim Getstream As Stream = Request.GetRequestStream()
                        Getstream.Write(byteArray, 0, byteArray.Length)
                        Getstream.Close()
                    Else
                        Dim byteData As Byte() = System.Text.Encoding.ASCII.GetBytes(data)
                        Request.KeepAlive = True
                        Dim postStream As Stream = Request.GetRequestStream()
                        postStream.Write(byteData, 0, byteData.Length)
                        postStream.Close()
                    End If
                End If
            End If

            Dim tmp As String
            Using response As WebResponse = Request.GetResponse()
                Using reader As New StreamReader(response.GetResponseStream())
                    tmp = reader.ReadToEnd()
                End Using
            End Using
            ' Only server replies are parsed; other hosts get the raw body.
            If dorreTecServer Then
                Return _parseServerData(tmp)
            End If
            ' Status ok here only means a response arrived; the body is returned unread.
            Return New HttpResult(tmp, "", 0, HttpStatus.ok)
        Catch ex As System.Exception
            Print.LogLokal($"Stuff -> Http -> _getHttp: URL: {url} -> {ex}")
            Return New HttpResult("", "", 0, HttpStatus.keinInternet)
        End Try
    End Function

    ''' <summary>
    ''' Joins pairs with &amp; as given, so callers must pass values already encoded; e.g. {"a":
    ''' "1", "b": "2"} gives "a=1&amp;b=2".
    ''' </summary>
    Private Function _getXWWWstring(data As Dictionary(Of String, String)) As String
        Dim result As String = ""
        If data IsNot Nothing Then
            Dim first = True
            For Each d In data
                If Not first Then result &= "&"
                result &= d.Key & "=" & d.Value
                first = False
            Next
        End If

        Return result
    End Function

End Module
End Namespace
