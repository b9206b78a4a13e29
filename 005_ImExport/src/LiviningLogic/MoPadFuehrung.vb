Imports System.IO
Imports System.Xml
Imports Datenmodel.Buchen.TrackingSequenzen
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.GeoDaten
Imports Datenmodel.GrundDaten.Terminals
Imports ImExport.GlobalFunctions
Imports System.Net
Imports Newtonsoft.Json
Imports System.Text
Imports System.Collections.Specialized
Imports System.Web

Namespace LiviningLogic
    ''' <summary>
    ''' Talks to the device's web service over HTTP form posts: it sends field polygons for a job,
    ''' registers devices and checks their access keys, and fetches tracking points in batches.
    ''' Those points are grouped into tracking sequences, saved, and their record IDs are confirmed
    ''' back to the service.
    ''' </summary>
    Public Class MoPadFuehrung
        Inherits ViewModelMaster
        ''' <summary>
        ''' Base address of the device's web service: app setting "MoPadUrl", else the device's fixed address.
        ''' </summary>
        Public Shared Property BasisUrl As String = If(System.Configuration.ConfigurationManager.AppSettings("MoPadUrl"), "http://203.0.113.10:8081/GeoData/web/")
        Private _AKey As String

        ''' <summary>
        ''' Time of the last POSZEIT value parsed by DatenAuswerten. LastCallTime returns it as the
        ''' start of the next batch for the same device.
        ''' </summary>
        Private LastCall As Date
        Private FirstCall As Date
        ''' <summary>
        ''' Running total of the COUNT values of every batch read by this instance; it is only ever
        ''' increased here.
        ''' </summary>
        Private DatenSatzAnzahl As New Integer
        ''' <summary>
        ''' Device passed to DatenLesenAsync; MinDate filters sequences by it.
        ''' </summary>
        Private NachladeDevice As Terminal
        ''' <summary>
        ''' One-shot start time: LastCallTime uses it for the next new device, then clears it and
        ''' sets ForceVon.
        ''' </summary>
        Public Property ForceTime As Date?
        ''' <summary>
        ''' Once set, every later DatenAbrufen adds forcevon=true; nothing in this class sets it
        ''' back.
        ''' </summary>
        Public ForceVon As Boolean

        ''' <summary>
        ''' Returns True only when the first space-separated word of the reply is "ok" in any case;
        ''' a failed or empty reply shows the reply text, and any exception is reported and gives
        ''' False.
        ''' </summary>
        Public Function MoPadDirekt(SBuchung As Datenmodel.Buchen.Sammelbuchung, Gerät As Terminal) As Boolean
            Try
                '===================================================================
                ' auslesen der Geodaten

                Dim Temp As New Text.StringBuilder
                Dim T As Integer = 10000
                For Each x In SBuchung.Zuordnungen
                    ' Fields without geodata are left out of the transfer.
                    If x.Schlag.GeoDaten Is Nothing Then Continue For
                    ' A GeoID of 0 means not yet numbered: the new ID is the largest existing
                    ' GeoID plus one, or 10001 when that maximum is 0. For example, existing IDs
                    ' 10001 and 10007 give 10008. The ID is saved at once so it stays the same for
                    ' later sends.
                    If x.Schlag.GeoDaten.GeoID = 0 Then
                        Dim NeueGeoID As Integer = Aggregate G As GeoData In DModell.Grunddaten.GeoDaten.GeometrieListe.Values Into Max(G.GeoID)
                        If NeueGeoID = 0 Then
                            NeueGeoID = 10001
                        Else
                            NeueGeoID += 1
                        End If
                        x.Schlag.GeoDaten.GeoID = NeueGeoID
                        x.Schlag.GeoDaten.Speichern()
                    End If

                    ' Field and farm names are escaped for XML attributes. GData is appended
                    ' unescaped as the element body, so it is sent exactly as stored.
                    Temp.AppendFormat("<Polygon name =""{0}"" order=""{1}"" gid=""{2}""  geoId=""{3}""", System.Security.SecurityElement.Escape(x.Schlag.Name), x.Reihung, Gerät.Kennung, x.Schlag.GeoDaten.GeoID)
                    Temp.AppendFormat(" landwirt=""{0}"" landwirtID=""{1}""", System.Security.SecurityElement.Escape(x.Schlag.Betrieb.Name), x.Schlag.Betrieb.Betrieb)
                    Temp.AppendFormat(" area=""{0}""", x.Schlag.Flaeche)
                    Temp.AppendFormat(">")
                    Temp.AppendLine()
                    Temp.AppendLine(x.Schlag.GeoDaten.GData)
                    Temp.AppendLine("</Polygon>")
                Next

                Dim MyJson = Temp.ToString

                Dim M As New NameValueCollection
                M.Clear()
                M.Add("polygons", MyJson)
                ' WRequest returns "" on any failure, so sP(0) is then "" and the else branch
                ' shows an empty server answer.
                Dim AH = WRequest(BasisUrl & "einsatzplan.htm", "POST", M)
                Dim sP() As String = AH.Split(" "c)
                If sP(0).ToLower = "ok" Then
                    MsgBox("Daten erfolgreich übertragen!")
                    Return True
                Else
                    MsgBox("Server antwortet:" & vbCrLf & vbCrLf & AH)
                End If
                Return False
            Catch ex As Exception
                Datenmodel.Print.FehlerWindow(ex, "ImExport -> MoPadFuehrung -> MoPadDirekt", 53, False, Nothing)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The device ID is placed in the query string as given. Returns the raw reply, which is ""
        ''' on any failure.
        ''' </summary>
        Public Function RegistSend(Device As String) As String
            Try
                Dim M As New NameValueCollection
                M.Clear()
                Dim AH = WRequest(BasisUrl & "registerDevice.htm?gids=" & Device, "POST", M)
                Return AH
            Catch ex As Exception
                Datenmodel.Print.FehlerWindow(ex, "ImExport -> MoPadFuehrung -> RegistSend", 52, False, Nothing)
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Same request as RegistSend plus the service flag, which selects the receiving side of
        ''' the registration.
        ''' </summary>
        Public Function RegistGet(Device As String) As String
            Try
                Dim M As New NameValueCollection
                M.Clear()
                Dim AH = WRequest(BasisUrl & "registerDevice.htm?gids=" & Device & "&service=PROFLURA", "POST", M)
                Return AH
            Catch ex As Exception
                Datenmodel.Print.FehlerWindow(ex, "ImExport -> MoPadFuehrung -> Registget", 54, False, Nothing)
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' The reply is parsed with CInt; an empty or non-numeric reply throws, is reported and
        ''' gives 0.
        ''' </summary>
        Public Function CheckKeyAllowGet(Device As String, Key As String) As Integer
            Try
                Dim M As New NameValueCollection
                M.Clear()
                Dim AH = WRequest(BasisUrl & "dbService.htm?pName=IS_REGISTERED&gid=" & Device & "&access_key_gps=" & Key & "&service=PROFLURA", "POST", M)
                Return CInt(AH)
            Catch ex As Exception
                Datenmodel.Print.FehlerWindow(ex, "ImExport -> MoPadFuehrung -> CheckKeyAllowget", 55, False, Nothing)
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Like CheckKeyAllowGet, but it checks the send key (access_key) without the service flag.
        ''' </summary>
        Public Function CheckKeyAllowSend(Device As String, Key As String) As Integer
            Try
                Dim M As New NameValueCollection
                M.Clear()
                Dim AH = WRequest(BasisUrl & "dbService.htm?pName=IS_REGISTERED&gid=" & Device & "&access_key=" & Key, "POST", M)
                Return CInt(AH)
            Catch ex As Exception
                Datenmodel.Print.FehlerWindow(ex, "ImExport -> MoPadFuehrung -> CheckAllowSend", 56, False, Nothing)
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Checks both keys in one request. An empty reply returns 0 silently; a non-numeric reply
        ''' shows the reply and the exception, then returns 0.
        ''' </summary>
        Public Function CheckState(Device As String, SendKey As String, GetKey As String) As Integer
            Dim AH As String = ""

            Try
                Dim M As New NameValueCollection
                M.Clear()
                AH = WRequest(BasisUrl & "dbService.htm?pName=IS_REGISTERED&gid=" & Device & "&access_key_gps=" & GetKey & "&service=PROFLURA&access_key=" & SendKey, "POST", M)

                If Not String.IsNullOrEmpty(AH) Then Return CInt(AH)

            Catch ex As Exception
                MsgBox(AH & vbCrLf & vbCrLf & ex.ToString)
            End Try
            Return 0
        End Function

        ''' <summary>
        ''' The body is returned only for status 200. Any exception, including timeouts and error
        ''' statuses that make GetResponse throw, yields "", and callers treat "" as no data.
        ''' </summary>
        Public Function WRequest(URL As String, method As String, Para As NameValueCollection) As String
            Dim responseData As String = ""

            Try
                Dim hwrequest As Net.HttpWebRequest = CType(Net.HttpWebRequest.Create(URL), Net.HttpWebRequest)
                hwrequest.Accept = "*/*"
                hwrequest.AllowAutoRedirect = True
                hwrequest.UserAgent = "http_requester/0.1"
                hwrequest.Timeout = 60000
                hwrequest.Method = method
                ' The comparison is case-sensitive, so only the exact method "POST" writes a form
                ' body.
                If hwrequest.Method = "POST" Then
                    hwrequest.ContentType = "application/x-www-form-urlencoded"
                    ' URL-encoded values are pure ASCII, so ASCII encoding loses nothing for them.
                    Dim encoding As New System.Text.ASCIIEncoding()
                    Dim postdata As New System.Text.StringBuilder
                    ' Keys are written as they are and values are URL-encoded, joined with "&".
                    ' For example, key polygons with value "<a b>" becomes "polygons=%3ca+b%3e".
                    For i As Integer = 0 To Para.Count - 1
                        If i <> 0 Then
                            postdata.Append("&")
                        End If
                        postdata.Append(Para.GetKey(i))
                        postdata.Append("=" & HttpUtility.UrlEncode(Para(i)))
                    Next
                    Dim postdatabytes As Byte() = encoding.GetBytes(postdata.ToString())
                    ' The length must be set before the request stream is opened.
                    hwrequest.ContentLength = postdatabytes.Length
                    Dim requeststream As Stream = hwrequest.GetRequestStream()
                    requeststream.Write(postdatabytes, 0, postdatabytes.Length)
                    requeststream.Close()
                End If
                Dim hwresponse As Net.HttpWebResponse = CType(hwrequest.GetResponse(), Net.HttpWebResponse)
                If hwresponse.StatusCode = Net.HttpStatusCode.OK Then
                    Dim responseStream As StreamReader = New StreamReader(hwresponse.GetResponseStream())
                    responseData = responseStream.ReadToEnd()
                End If
                hwresponse.Close()
            Catch ex As Exception
                responseData = ""
            End Try

            Return responseData
        End Function

        ''' <summary>
        ''' Posts the comma-separated record IDs as "files" to mark them as taken over. The key is
        ''' only added when it is not empty, and DatenAuswerten passes on the key it was given,
        ''' which is "" when called from LeseDaten.
        ''' </summary>
        Public Function DatenBestätigen(P As String, AccessKey As String) As String
            Dim M As New NameValueCollection
            M.Clear()
            M.Add("files", P)
            Dim Ziel As String = BasisUrl & "comlinkDataDone.htm?service=" & ServiceName()
            If AccessKey <> "" Then Ziel &= "&accesskey=" & AccessKey
            Dim AH = WRequest(Ziel, "POST", M)
            Return AH
        End Function

        ''' <summary>
        ''' Fetching and confirming both use this value, so they address the same service.
        ''' </summary>
        Public Function ServiceName() As String
            If DModell.IstSupportConfig Then
                Return "proflura_albe"
            Else
                Return "proflura"
            End If
        End Function

        ''' <summary>
        ''' Asks for at most 50 reduced records of the trimmed device ID, starting at LastDate
        ''' written as dd.MM.yyyy HH:mm:ss.
        ''' </summary>
        Public Function DatenAbrufen(Device As Terminal, AccessKey As String, LastDate As Date) As String
            Dim M As New NameValueCollection
            M.Clear()
            Dim Ziel As String = BasisUrl & "comlinkData.htm?gids=" & Trim(Device.Kennung) & "&type=reduce&service=" & ServiceName() & "&max=50&von=" & LastDate.ToString("dd.MM.yyyy HH:mm:ss")
            If Not String.IsNullOrWhiteSpace(AccessKey) Then Ziel &= "&accesskey=" & AccessKey
            If ForceVon Then Ziel &= "&forcevon=true"
            Return WRequest(Ziel, "POST", M)
        End Function

        ''' <summary>
        ''' Returns at once; DatenLesen runs on a thread-pool task, and the caller gets neither a
        ''' result nor a completion signal.
        ''' </summary>
        Public Sub DatenLesenAsync(Optional Device As Terminal = Nothing)
            NachladeDevice = Device
            Task.Run(Function() DatenLesen(Device))
        End Sub


        ''' <summary>
        ''' Without a device, every displayed terminal of type MoPad is read, one after another.
        ''' Always returns 0.
        ''' </summary>
        Public Function DatenLesen(Optional Device As Terminal = Nothing) As Integer
            If Device Is Nothing Then
                For Each D In (From T As Terminal In DModell.Grunddaten.Terminal.TerminalListe.Values Where T.Anzeigen AndAlso T.GeraeteTyp = GeraeteTypen.MoPad)
                    LeseDaten(D)
                Next
            Else
                LeseDaten(Device)
            End If
            Return 0
        End Function

        ''' <summary>
        ''' Fetches and evaluates again as long as the last batch reports a positive COUNT; COUNT 0,
        ''' an empty reply, or a reply that cannot be read (-1) ends the loop. For example, batches
        ''' reporting 50, 50, 20 and then 0 take four requests.
        ''' </summary>
        Private Sub LeseDaten(Device As Terminal)
            Do
            Loop While DatenAuswerten(DatenAbrufen(Device, "", LastCallTime(Device)), "") > 0
        End Sub

        ''' <summary>
        ''' Last device given to LastCallTime, compared by reference, to decide between the stored
        ''' LastCall and a new start time.
        ''' </summary>
        Dim LastDevice As Terminal
        ''' <summary>
        ''' Cached by MinDate and computed at most once per instance.
        ''' </summary>
        Dim _MinDate As Date?

        ''' <summary>
        ''' On the first call for a device, the result is ForceTime if set, otherwise the latest
        ''' Ende of that device's sequences. If there are none, .Value throws and the start falls
        ''' back to midnight seven days ago. Further calls for the same device return LastCall.
        ''' </summary>
        Private Function LastCallTime(Device As Terminal) As Date
            If LastDevice IsNot Device Then
                LastDevice = Device
                If ForceTime.HasValue Then
                    Dim C As Date = ForceTime.Value
                    ForceTime = Nothing
                    ForceVon = True
                    Return C
                Else
                    Try
                        Return (Aggregate S As TrackingSequenz In DModell.Buchungen.TrackingSequenzen.SequenzListe.Values Where S.Device Is Device Into Max(S.Ende)).Value
                    Catch ex As Exception
                        Return DateAdd(DateInterval.Day, -7, Now.Date)
                    End Try
                End If

            Else
                Return LastCall
            End If
        End Function

        ''' <summary>
        ''' Earliest Beginn among NachladeDevice's sequences, cached after the first call; if the
        ''' query throws, the current time is cached instead.
        ''' </summary>
        Private Function MinDate() As Date
            If Not _MinDate.HasValue Then
                Try
                    _MinDate = Aggregate S As TrackingSequenz In DModell.Buchungen.TrackingSequenzen.SequenzListe.Values Where S.Device Is NachladeDevice Into Min(S.Beginn)
                Catch ex As Exception
                    _MinDate = Now()
                End Try
            End If
            Return _MinDate.Value
        End Function
        ''' <summary>
        ''' Wertet die XML aus, in der die Trackingdaten geliefert werden, und fügt sie dann der Datenbank hinzu
        ''' </summary>
        Private Function DatenAuswerten(sXML As String, AccessKey As String) As Integer

            ' COUNT of this batch and the value returned to LeseDaten: above 0 continues the loop,
            ' 0 ends it, and -1 marks a reply that could not be read.
            Dim DatenAnzahl As Integer
            ' An empty reply, which is how WRequest reports failure, ends reading without any
            ' message.
            If sXML <> "" Then
                Try

                    Dim xmlDoc As XmlDocument = New XmlDocument()
                    xmlDoc.Load(New StringReader(sXML))

                    Dim xmlFile As XmlReader
                    xmlFile = New XmlNodeReader(xmlDoc.DocumentElement)

                    xmlDoc = Nothing

                    Dim xmlString As String = Nothing
                    Dim ATag As String = ""
                    Dim BTag As String = ""

                    Dim AktDevice As Terminal = Nothing

                    Dim Punkt As Datenmodel.Buchen.TrackingPunkt = Nothing
                    Dim Sequenz As TrackingSequenz = Nothing
                    Dim PunktAnzahl As Integer = 0
                    Dim DataIds As String = ""


                    ' xmlString holds the name of the last opened element, so each text node is
                    ' assigned to the element just before it. A FILEITTEM start begins a new
                    ' point, and its end files that point.
                    While (xmlFile.Read())
                        Select Case xmlFile.NodeType
                            Case XmlNodeType.Element
                                xmlString = xmlFile.Name

                                If xmlString = "FILEITTEM" Then
                                    Punkt = New Datenmodel.Buchen.TrackingPunkt
                                End If
                            Case XmlNodeType.Text
                                Select Case xmlString
                                    Case "COUNT"
                                        DatenAnzahl = CInt(xmlFile.Value)
                                        DatenSatzAnzahl += DatenAnzahl
                                    Case "POSLAENGE"
                                        ' Coordinates and COUNT go through CInt, which rounds
                                        ' fractions; non-numeric text throws into the outer catch.
                                        Punkt.Lng = CInt(xmlFile.Value)
                                    Case "POSBREITE"
                                        Punkt.Lat = CInt(xmlFile.Value)
                                    Case "POSZEIT"
                                        Punkt.Zeitpunkt = Datenmodel.Stuff.Stuff.DateTimeToTimestamp(CDate(xmlFile.Value))
                                        ' LastCall ends as the time of the last point in the
                                        ' batch, and the next fetch starts from it.
                                        LastCall = CDate(xmlFile.Value)
                                    Case "GID"
                                        ' GID only matters at the first item, where it selects the
                                        ' device. NAME values are collected as the IDs to confirm.
                                        ATag = xmlFile.Value
                                    Case "NAME"
                                        BTag = xmlFile.Value
                                End Select

                            Case XmlNodeType.EndElement
                                If xmlFile.Name = "FILEITTEM" Then
                                    ' The device and its newest sequence are looked up once per
                                    ' batch, at the first item. PunktAnzahl takes the timestamp of
                                    ' the refreshed Ende and is passed to PunkteSpeichernInsert; a
                                    ' missing Ende leaves it at 0.
                                    If AktDevice Is Nothing Then
                                        AktDevice = DModell.Grunddaten.Terminal.TerminalListe.Values.FirstOrDefault(Function(T As Terminal) T.Kennung = ATag)
                                        Sequenz = (From S In DModell.Buchungen.TrackingSequenzen.SequenzListe.Values Where S.Device Is AktDevice Order By S.Beginn Descending).FirstOrDefault
                                        If Not Sequenz Is Nothing Then
                                            Sequenz.RefreshEnde()
                                            Try
                                                PunktAnzahl = Datenmodel.Stuff.Stuff.DateTimeToTimestamp(Sequenz.Ende.Value)
                                            Catch : End Try
                                        End If
                                    End If
                                    If Sequenz Is Nothing Then
                                        Sequenz = New TrackingSequenz(DModell.Buchungen.TrackingSequenzen)
                                        Sequenz.Device = AktDevice
                                        Sequenz.CreateNewId()
                                        PunktAnzahl = 0
                                    Else
                                        ' More than 30 minutes between the sequence's Ende and the
                                        ' point just read closes the sequence: it is marked
                                        ' finished and saved with its points, and a new one with a
                                        ' fresh ID and PunktAnzahl 0 starts. For example, Ende
                                        ' 10:00 and a point at 10:31 give 31 and split; a point at
                                        ' 10:30 does not.
                                        If Sequenz.Ende.HasValue AndAlso DateDiff(DateInterval.Minute, Sequenz.Ende.Value, LastCall) > 30 Then
                                            Sequenz.abgeschlossen = True
                                            Sequenz.Speichern()
                                            Sequenz.PunkteSpeichernInsert(PunktAnzahl)
                                            Sequenz = New TrackingSequenz(DModell.Buchungen.TrackingSequenzen)
                                            Sequenz.Device = AktDevice
                                            Sequenz.CreateNewId()
                                            PunktAnzahl = 0
                                        End If
                                    End If
                                    Sequenz.PunktListe.Add(Punkt)
                                    If DataIds = "" Then
                                        DataIds = BTag
                                    Else
                                        DataIds &= "," & BTag
                                    End If
                                End If
                        End Select
                    End While
                    ' Only the sequence still open after the loop is saved here. If saving fails,
                    ' the error is reported and DatenAnzahl becomes 0, which skips the
                    ' confirmation and ends LeseDaten's loop.
                    Try
                        If Not Sequenz Is Nothing Then
                            Sequenz.Speichern()
                            Sequenz.PunkteSpeichernInsert(PunktAnzahl)
                        End If
                    Catch ex As Exception
                        Datenmodel.Print.FehlerWindow(ex, "ImExport -> MoPadFuehrung -> DatenAuswerten", 51, False, Nothing)
                        DatenAnzahl = 0
                    End Try
                    ' IDs are confirmed only for a non-zero COUNT with a successful save, so a
                    ' failed save leaves those records unconfirmed.
                    If DatenAnzahl <> 0 Then
                        DatenBestätigen(DataIds, AccessKey) 'Protokollierung
                    End If

                Catch ex As Exception
                    ' This exact plain-text reply is not XML, so loading it throws; it is treated
                    ' as no data, with no message. Any other failure is reported, the raw reply is
                    ' appended with a time to a log file under the user's application-data folder,
                    ' and -1 is returned.
                    If sXML = "GID nicht verfuegbar!" Then
                        DatenAnzahl = 0
                    Else
                        Datenmodel.Print.FehlerWindow(ex, "ImExport -> MoPadFuehrung -> DatenAuswerten", 57, False, Nothing)
                        Try
                            Dim DestinationPathSuperior As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\FENNETO-Solutions\ProFlura\AutoDok.log"
                            If Not File.Exists(DestinationPathSuperior) Then
                                File.Create(DestinationPathSuperior).Close()
                                Dim sw = New StreamWriter(DestinationPathSuperior, True)
                                sw.WriteLine(Date.Now & " - " & sXML)
                                sw.Flush()
                                sw.Close()
                            Else
                                Dim sw = New StreamWriter(DestinationPathSuperior, True)
                                sw.WriteLine(Date.Now & " - " & sXML)
                                sw.Flush()
                                sw.Close()
                            End If
                        Catch : End Try
                        DatenAnzahl = -1
                    End If
                Finally

                End Try
                Return DatenAnzahl
            Else
                Return 0
            End If
        End Function

    End Class

End Namespace
