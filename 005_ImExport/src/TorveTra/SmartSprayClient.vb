' Wraps a remote spray-management API client for a desktop view model: it logs in with user name
' and password, loads clients, operators, manufacturers, fields, devices, nozzles and spray
' programs into a SprayModell, and writes operators, jobs and fields back. The SmartSpray property
' builds the API client on demand, and building it fetches a token and fills BetriebID, which
' almost every call passes as its first argument. Many methods set SmSpray to Nothing after their
' call, so the next access logs in again with a fresh token. SprayModell holds the loaded data as
' observable collections plus a filtered, sorted nozzle view for binding.
Imports ASSWControls
Imports Inovel.SprayTools.Web
Imports Inovel.SprayTools.Web.Model
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Media

Namespace TorveTra
''' <summary>
''' Der SmartSprayClient basiert auf dem fertigen Spaytools SDK das hier Verwendet wird
''' Somit können einige Befehle nicht verwendet werden (Siehe Dokumentation)
''' Die Referenz dokumentation ist aufgrund des SDKs hier zu finden
''' https://productreferencedoc.inovelgmbh.de/
''' </summary>
Public Class SmartSprayClient
    Inherits ViewModelMaster

    ''' <summary>
    ''' Sent URL-encoded in the token request; DatenLaden refuses to start when this or PassWord is
    ''' blank or whitespace.
    ''' </summary>
    Public Property UserName As String
    Public Property PassWord As String

    ''' <summary>
    ''' Hard-wired to False, so every branch on it picks the production API and token endpoints.
    ''' </summary>
    Public ReadOnly Property IstTestumgebung As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property URLInovel As String
        Get
            If IstTestumgebung Then
                Return "https://cloud-demo.farmunited.com/cxf/web/api"
            Else
                Return "https://cloud.farmunited.com/cxf/web/api"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Written only by GetAccessToken from the token payload; keeps its last value if a later token
    ''' cannot be parsed.
    ''' </summary>
    Private _BetriebID As Guid
    Public ReadOnly Property BetriebID As Guid
        Get
            Return _BetriebID
        End Get
    End Property

    ''' <summary>
    ''' Spray Tools API client. It is very important to create API client only once.
    ''' </summary>
    Private WithEvents SmSpray As Api.CustomersApi

    ''' <summary>
    ''' The client is kept once its login succeeds. Building it also requests a token, which fills
    ''' BetriebID, so BetriebID is Guid.Empty until this property has run once. Calls written as
    ''' SmartSpray.X(BetriebID) still get the right id, because VB evaluates the call target before
    ''' its arguments.
    ''' </summary>
    Public ReadOnly Property SmartSpray As Api.CustomersApi
        Get
            Try
                'SmartSpray Client
                If SmSpray Is Nothing Then
                    ' The client is stored before the token is fetched, so if GetAccessToken
                    ' throws past its own handler the Catch below leaves a client without an
                    ' Authorization header in SmSpray.
                    SmSpray = New Api.CustomersApi(URLInovel)

                    Dim AccessToken = GetAccessToken()

                    ' GetAccessToken returns an empty string only when the server answered 401;
                    ' the half-built client is dropped so the next access tries to log in again.
                    If AccessToken = "" Then
                        SmSpray = Nothing
                        Return Nothing
                    Else
                        ' The header is added once per client instance; clearing SmSpray elsewhere
                        ' is what makes a new token get attached.
                        SmSpray.Configuration.DefaultHeader.Add("Authorization", Convert.ToString("Bearer ") & AccessToken)
                    End If

                End If
                Return SmSpray
            Catch ex As Exception
                Datenmodel.Print.FehlerWindow(ex, "ImExport -> SmartSprayClient -> SmartSpray", 6, False, Nothing)
                Return Nothing
            End Try
        End Get
    End Property

#Region "Daten zum management der UI zusammenfassen"

    ''' <summary>
    ''' Filled by DatenLaden and read by the UI; created in the constructor so DatenLaden can add to
    ''' its collections straight away.
    ''' </summary>
    Public Property SprühModell As SprayModell

    Public Sub New()
        SprühModell = New SprayModell
    End Sub


    ''' <summary>
    ''' Setzt oder erstellt die Fahrerdaten
    ''' </summary>
    ''' <param name="Name"></param>
    ''' <param name="Vorname"></param>
    ''' <returns>SmartID</returns>
    Public Function WriteFahrerDaten(Name As String, Vorname As String, SmartID As Guid?) As Guid
        ' An existing SmartID means update, otherwise create. If the call throws, the error window
        ' is shown and the function ends without Return, so the caller gets Guid.Empty.
        Try
            If SmartID.HasValue Then
                ' Both names pass through Encode; Vorname goes into Roleidentifier and Name into
                ' Name.
                SmartSpray.UpdateOperator(BetriebID, New Model.ModelOperator(LoadedFromServer:=False, Roleidentifier:=Encode(Vorname), Id:=SmartID.Value, Name:=Encode(Name)))
                SmSpray = Nothing
                Return SmartID.Value
            Else
                Dim NewUser = SmartSpray.AddOperator(BetriebID, New ModelOperator(LoadedFromServer:=False, Roleidentifier:=Encode(Vorname), Id:=Nothing, Name:=Encode(Name)))
                SmSpray = Nothing
                Return NewUser.Id
            End If

        Catch ex As Exception
            Datenmodel.Print.FehlerWindow(ex, "ImExport -> SmartSprayClient -> WriteFahrerDaten", 7, False, Nothing)
        Finally

        End Try


    End Function

    Public Function GetJobs() As List(Of Job)
        ' Clearing the client first forces a new login, so the job list is read with a fresh token
        ' and a freshly parsed BetriebID.
        SmSpray = Nothing
        Return SmartSpray.GetJobs(BetriebID)
    End Function

    Public Function GetJob(JobID As Guid) As Job
        ' Reuses the cached client and token, unlike most other calls here.
        Return SmartSpray.GetJob(BetriebID, JobID)
    End Function

    Public Function GetFahrSpur()

        Return Nothing

    End Function

    Private Function ZeitConverter(Datum As Date) As Date
        ' Rebuilds the date from year to minute only, so seconds and fractions are dropped;
        ' 2019-01-01 01:00:30 becomes the string 2019-01-01T01:00:00Z before parsing with the
        ' invariant culture.
        Dim DateString As String = String.Format("{0:0000}-{1:00}-{2:00}T{3:00}:{4:00}:00Z", Datum.Year, Datum.Month, Datum.Day, Datum.Hour, Datum.Minute)
        Return Date.ParseExact(DateString, "yyyy-MM-ddTHH:mm:sssZ", Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Function GetJournalSumEintrage(Von As Date, Bis As Date)

        Dim S As Date = "1.1.2019 1:00:00"
        Dim E As Date = "31.12.2020 12:59:00"
        Dim k As Guid = Guid.Parse("e0447ac4-3791-45e7-a61c-1e84e9df2c24")
        Dim m As Guid = Guid.Parse("40aae858-f77b-4063-942a-ac45858a22be")

        'TestSummary
        'e0447ac4-3791-45e7-a61c-1e84e9df2c24

        'TestGerätID
        '40aae858-f77b-4063-942a-ac45858a22be

        Dim JournalSumEntrys As List(Of JournalSummaryEntry) = (SmartSpray.GetJournalSummary(BetriebID, ZeitConverter(S), ZeitConverter(E), Nothing, Nothing))

        Return JournalSumEntrys

    End Function

    Public Function GetJobSprays(JobID As Guid)


        Return SmartSpray.GetJobSprays(BetriebID, JobID)

    End Function

    ''' <summary>
    ''' Schreibt oder erstellt die Arbeitsaufträge
    ''' </summary>
    ''' <param name="Job">Der Job inhalt als ModelObjekt</param>
    ''' <param name="Update">Ein neuer Job, oder eine veränderung eines Bestehenden</param>
    ''' <returns></returns>
    Public Function WriteJob(Job As Job, Update As Boolean) As Guid
        ' Update sends the job as is and returns its own Id; otherwise the server's answer
        ' supplies the new Id. Either way the client is dropped afterwards.
        If Update Then
            SmartSpray.UpdateJob(BetriebID, Job)
            SmSpray = Nothing
            Return Job.Id
        Else
            Dim NeuerJob = SmartSpray.AddJob(BetriebID, Job)
            SmSpray = Nothing
            Return NeuerJob.Id
        End If

    End Function

    Public Function GetFahrer(FahrerID As Guid) As ModelOperator
        Dim Fahrer = SmartSpray.GetOperator(BetriebID, FahrerID)
        SmSpray = Nothing
        Return Fahrer
    End Function

    ''' <summary>
    ''' Löscht den FahrerMit der ID
    ''' </summary>
    ''' <param name="Id">Die ID des Fahrers in Smartspray</param>
    Public Sub FahrerLöschen(Id As Guid)
        SmartSpray.DeleteOperator(BetriebID, Id)
        SmSpray = Nothing
    End Sub


    Public Sub SprüherLöschen(ID As Guid)
        SmartSpray.DeleteDevice(BetriebID, ID)
        SmSpray = Nothing
    End Sub

    Public Function SchlagToCeres(value As VmSchlagPF) As VmSmSpField

        ' Id starts as Nothing so the server assigns one unless the block below marks the field as
        ' already known.
        Dim SchlagNeu As New Field(LoadedFromServer:=False, Id:=Nothing, Name:=value.Daten.Name, Varieties:=New List(Of Variety))

        Dim Vorhanden As Boolean
        ' Only a field that is not flagged Unbekannt and already has a SmartKey counts as existing
        ' and is updated rather than added.
        If value.Unbekannt = False AndAlso value.HasSmartID Then
            SchlagNeu.Id = value.Daten.SmartKey
            Vorhanden = True
        End If

        For Each Satz In value.SatzListe
            ' The variety name joins Name and KW with a space, e.g. "Apple" and "12" give "Apple
            ' 12". LaneWidth starts at 0 and is replaced only when Reihenabstand has a value.
            Dim SorteNeu As New Variety(LoadedFromServer:=False, AdditionalAttributes:=Nothing, Id:=Nothing, Version:=0, LaneWidth:=0, Name:=Satz.Daten.Name & " " & Satz.Daten.KW, FieldArea:=Satz.Daten.Flaeche)
            If Satz.Daten.GeoDaten IsNot Nothing Then SorteNeu.GeoData = CreateGeoJSON(Satz.Daten.GeoDaten.GData)

            If Satz.Daten.Reihenabstand.HasValue Then SorteNeu.LaneWidth = CDbl(Satz.Daten.Reihenabstand)
            If Satz.SmartKey.HasValue Then SorteNeu.Id = Satz.SmartKey.Value

            SchlagNeu.Varieties.Add(SorteNeu)
        Next

        Dim Updated As Field
        If Vorhanden Then
            SmartSpray.UpdateField(BetriebID, SchlagNeu)
            ' After an update the field is read back, so Updated holds the server's current
            ' varieties and their ids.
            Updated = SmartSpray.GetField(BetriebID, SchlagNeu.Id, Nothing)
        Else
            Updated = SmartSpray.AddField(BetriebID, SchlagNeu)
            ' A newly added field's id is stored back on the source, which is why ProFluraID below
            ' equals the server field id in both branches.
            value.Daten.SmartKey = Updated.Id
        End If
        Dim NewVmSmAnlage As New VmSmSpField With {.Daten = Updated, .ProFluraID = value.Daten.SmartKey, .PFerkannt = True}

        ' Variety ids are copied back by position, so this relies on the server returning
        ' varieties in the order they were sent; a returned list longer than SatzListe would throw
        ' an index error.
        For i = 0 To Updated.Varieties.Count - 1
            value.SatzListe(i).Daten.SmartKey = Updated.Varieties(i).Id
            NewVmSmAnlage.Sorten.Add(New VmSmSpSatz With {.Daten = Updated.Varieties(i), .PFerkannt = True})
        Next

        Return NewVmSmAnlage
    End Function

    ''' <summary>
    ''' Builds a GeoJSON Feature with one polygon ring from a space-separated list of points, each
    ''' point already in "x,y" form.
    ''' </summary>
    Private Function CreateGeoJSON(Daten As String) As String
        Dim SB As New Text.StringBuilder()
        Dim first = False


        Dim Anfang = "{""type"":""Feature"",""geometry"":{""type"":""Polygon"",""coordinates"":[["

        SB.Append(Anfang)
        Dim Punkte = Daten.Split(CChar(" "))
        For Each Item In Punkte
            ' The flag turns True after the first point, so every point except the first is
            ' preceded by a comma.
            If first Then
                SB.Append(",")
            End If
            ' Each item is wrapped as is; "7.1,47.2 7.3,47.4" yields coordinates
            ' [[[7.1,47.2],[7.3,47.4]]].
            SB.AppendFormat("[{0}]", Item)

            first = True
        Next

        Dim Ende = "]]},""porpertes"":{},""id"":""field""}"
        SB.Append(Ende)

        Return SB.ToString

    End Function

    Public Function GetSprüher(ID As Guid)

        Dim Sprueher = SmartSpray.GetDevice(BetriebID, ID)
        SmSpray = Nothing

        Return Sprueher
    End Function

    Public Sub DeleteProgramm(ID As String)
        ' ID must be a GUID string; Guid.Parse throws on any other text before the API is called.
        SmartSpray.DeleteSprayProgram(BetriebID, Guid.Parse(ID))
        SmSpray = Nothing
    End Sub

#End Region


    ''' <summary>
    ''' Aufruf um einen Überschsicht Der Herstlle und Modelle zu bekommen
    ''' </summary>
    ''' <returns>List(Of Manufacturer)</returns>
    Public Function GetManufaktorer() As List(Of Manufacturer)

        Dim Output = SmartSpray.GetAvailableManufacturers(BetriebID)
        SmSpray = Nothing
        Return Output
    End Function

    Public Function DatenLaden() As Boolean
        Try


            ' Checked before touching SmartSpray so blank credentials never reach the token
            ' endpoint.
            If String.IsNullOrWhiteSpace(PassWord) OrElse String.IsNullOrWhiteSpace(UserName) Then
                MsgBox("Logindaten unvollständig!", vbOKOnly + vbInformation, "ProFlura")
                Return False
            End If

            ' The null-conditional call turns a failed login, where SmartSpray returns Nothing,
            ' into Betrieb = Nothing and so into a False result below.
            SprühModell.Betrieb = SmartSpray?.GetClient(BetriebID)

            If SprühModell.Betrieb Is Nothing Then
                Return False
            End If

            'Nutzer Laden
            For Each Nutzer In SmartSpray.GetOperators(BetriebID)
                SprühModell.FahrerListe.Add(New VmSmSpMitarbeiter With {.Daten = Nutzer})
            Next

            'Hersteller Laden
            Dim Hersteller = SmartSpray.GetAvailableManufacturers(BetriebID)
            For Each It In Hersteller
                SprühModell.Hersteller.Add(New ListItem With {.IDKey = It.Id, .Name = It.CompanyName})
            Next

            'Anlagen Laden Schlag
            Dim Devices = SmartSpray.GetDevices(BetriebID, Nothing)
            ' Devices are fetched before the fields but processed only after the field list has
            ' been built.
            Dim fields = SmartSpray.GetFields(BetriebID, False, Nothing)
            For Each Anlage In fields
                Dim NewVmSmAnlage As New VmSmSpField With {.Daten = Anlage}
                If Anlage.Varieties IsNot Nothing Then
                    For Each Item In Anlage.Varieties
                        NewVmSmAnlage.Sorten.Add(New VmSmSpSatz With {.Daten = Item})
                    Next
                End If
                SprühModell.AnlagenListe.Add(NewVmSmAnlage)
            Next

            'Daten laden Geräte
            For Each Gerät In Devices
                ' Each device is loaded in its own Try; any failure skips the rest of that device
                ' silently and it is not added to SpruehGeraete, while the other devices still
                ' load.
                Try

                    Dim NEwSprüher As New VmSpruehGeraet With {.Daten = Gerät, .HerstellerListe = SprühModell.Hersteller}

                    ' The first device that gets this far supplies the whole nozzle list,
                    ' catalogue and custom; later devices only add their custom nozzles so
                    ' catalogue entries are not duplicated.
                    If SprühModell.NozzleList.Count = 0 Then
                        ' This replaces the NozzleList instance; a NozzleView created earlier
                        ' keeps wrapping the previous list.
                        SprühModell.NozzleList = SmartSpray.GetNozzlesByDeviceId(BetriebID, Gerät.Id)
                    Else
                        Dim Duesen = SmartSpray.GetNozzlesByDeviceId(BetriebID, Gerät.Id)
                        SprühModell.NozzleList.AddRange(Duesen.Where(Function(Noz) Noz.Custom = True))
                    End If

                    NEwSprüher.GeraeteConfig = SmartSpray.GetDeviceConfig(BetriebID, Gerät.Id)
                    NEwSprüher.SectionCofiged = True

                    Dim Düsenlist = SmartSpray.GetNozzleConfigurations(BetriebID, Gerät.Id)

                    For Each Düsenkonfig In Düsenlist
                        NEwSprüher.DuesenConfigurations.Add(Düsenkonfig)
                    Next

                    Dim SmartProgamme = SmartSpray.GetSprayPrograms(BetriebID, Gerät.Id)
                    For Each Program In SmartProgamme

                        Dim NewSprühProgramm As New VmSpruehProgramm With {.Daten = Program}

                        ' A program whose Id is also a key in the local spray program catalogue is
                        ' flagged and linked to that local entry; others are shown without a local
                        ' counterpart.
                        If DModell.Grunddaten.SpruehProgramme.ProgrammListe.ContainsKey(Program.Id) Then
                            NewSprühProgramm.HatPFZuordnung = True
                            NewSprühProgramm.PFDaten = DModell.Grunddaten.SpruehProgramme(Program.Id)
                        End If

                        NEwSprüher.SpruehProgramme.Add(NewSprühProgramm)
                    Next

                    SprühModell.SpruehGeraete.Add(NEwSprüher)

                Catch ex As Exception

                End Try

            Next

            Return True

        Catch ex As Exception
            ' Any failure outside the per-device loop is shown as the full exception text and
            ' reported as False; collections already filled are kept.
            MsgBox(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Performs an OAuth2 password-grant request, returns the raw access token and, as a side
    ''' effect, sets _BetriebID from the token's roleMappingId claim.
    ''' </summary>
    Private Function GetAccessToken() As String
        Try

            Dim TokenUrl As String

            If IstTestumgebung Then
                TokenUrl = "https://sso-demo.farmunited.com/auth/realms/smartspray/protocol/openid-connect/token"
            Else
                TokenUrl = "https://sso.farmunited.com/auth/realms/smartspray/protocol/openid-connect/token"
            End If
            ' The app setting SmartSprayTokenUrl points the token request elsewhere (this machine).
            TokenUrl = If(System.Configuration.ConfigurationManager.AppSettings("SmartSprayTokenUrl"), TokenUrl)


            ' Autorisierung
            Dim TokenAnfrage As Net.HttpWebRequest = DirectCast(Net.WebRequest.Create(TokenUrl), Net.HttpWebRequest)
            Dim postData As String = "grant_type=password"
            postData += "&client_id=server"
            If IstTestumgebung Then
                postData += "&client_secret=YOUR_DEMO_CLIENT_SECRET"
            Else
                postData += "&client_secret=YOUR_CLIENT_SECRET"
            End If

            postData += ("&username=" + System.Web.HttpUtility.UrlEncode(UserName))
            postData += ("&password=" + System.Web.HttpUtility.UrlEncode(PassWord))
            Dim byteArray() As Byte = Text.Encoding.ASCII.GetBytes(postData)

            TokenAnfrage.Method = "POST"
            TokenAnfrage.ContentType = "application/x-www-form-urlencoded"
            TokenAnfrage.ContentLength = byteArray.Length
            Using dataStream As IO.Stream = TokenAnfrage.GetRequestStream()
                dataStream.Write(byteArray, 0, byteArray.Length)
            End Using

            ' Set after the body has already been written; the form fields above carry the actual
            ' login.
            TokenAnfrage.Credentials = Net.CredentialCache.DefaultCredentials
            Dim Antwort As Net.HttpWebResponse = DirectCast(TokenAnfrage.GetResponse(), Net.HttpWebResponse)

            Dim rec As IO.Stream = Antwort.GetResponseStream
            Dim DStream As New IO.StreamReader(rec)

            Dim Result As String = DStream.ReadToEnd
            DStream.Close()
            Antwort.Close()

            Dim GesamtDokument = DirectCast(JsonConvert.DeserializeObject(Result), Linq.JObject)
            ' Throws when the response has no access_token, which lands in the outer Catch.
            Dim TeilDokument As String = GesamtDokument("access_token").Value(Of String)

            '*** BetriebID ermitteln ***
            Try
                ' A JWT has three dot-separated parts; the middle one is the base64 payload
                ' holding the claims.
                Dim DataStrings = TeilDokument.Split(CChar("."))
                Dim LongTokend = DataStrings(1)
                ' Base64 needs a length divisible by 4, so the stripped padding is restored; a
                ' payload of 10 characters gives 10 Mod 4 = 2 and gets "==" to reach 12.
                Select Case LongTokend.Length Mod 4
                    Case 1
                        LongTokend = LongTokend & "==="
                    Case 2
                        LongTokend = LongTokend & "=="
                    Case 3
                        LongTokend = LongTokend & "="
                End Select

                Dim PayloadBytes = Convert.FromBase64String(LongTokend)
                Dim PayloadJson = Text.Encoding.UTF8.GetString(PayloadBytes)

                Dim jObject = DirectCast(JsonConvert.DeserializeObject(PayloadJson), Linq.JObject)

                Dim TeilStringg As String = jObject("roleMappingId").Value(Of String)

                _BetriebID = Guid.Parse(TeilStringg)

            Catch ex As Exception
                Datenmodel.Print.FehlerWindow(ex, "ImExport -> SmartSprayClient -> GetAccessToken", 5, False, Nothing)
            End Try
            '*** BetriebID ermitteln ***


            Return TeilDokument
        Catch ex As Exception
            ' A 401 is detected from the exception text. Only this case returns an empty string;
            ' any other error returns the exception text itself.
            If ex.ToString.Contains("401") Then
                MsgBox("Zugangsdaten zu Smartspray sind ungültig!", vbOKOnly + vbInformation, "ProFlura - Smartspray")
                Return ""
            Else
                Datenmodel.Print.FehlerWindow(ex, "ImExport -> SmartSprayClient -> GetAccessToken", 4, False, Nothing)
                Return ex.ToString
            End If
        End Try

    End Function


    ''' <summary>
    ''' Converts the text to UTF-8 bytes and decodes them again; GetBytes does not add the
    ''' byte-order mark, so none appears in the result.
    ''' </summary>
    Public Function Encode(ByVal str As String) As String
        Dim Encoding As New System.Text.UTF8Encoding(True)
        Dim bytes As Byte() = Encoding.GetBytes(str)
        Return Encoding.GetString(bytes)
    End Function

End Class


''' <summary>
''' Data holder bound by the UI: the client record, operators, fields, devices, manufacturers and
''' nozzles loaded by DatenLaden.
''' </summary>
Public Class SprayModell
    Inherits ViewModelMaster

    Public Class NozzleFilter
        Public Property Device As Guid

        ''' <summary>
        ''' Accepts only objects that are Nozzle instances with Custom False; anything else,
        ''' including Nothing, is rejected.
        ''' </summary>
        Public Function Filter(item As Object) As Boolean
            Dim Noz = TryCast(item, Model.Nozzle)
            If Noz IsNot Nothing Then
                If Noz.Custom = False Then
                    Return True
                Else
                    Return False
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' Same test as Filter: only catalogue (non-custom) nozzles pass.
        ''' </summary>
        Public Function FilterForDevice(item As Object) As Boolean
            Dim Noz = TryCast(item, Model.Nozzle)
            If Noz IsNot Nothing Then
                If Noz.Custom = False Then
                    Return True
                Else
                    Return False
                End If
            End If
            Return False
        End Function

    End Class


    Public Property NozzleList As New List(Of Nozzle)
    Private _NozzelView As ListCollectionView

    Private NozFilter As NozzleFilter = New NozzleFilter


    ''' <summary>
    ''' Created lazily on first read over the NozzleList present at that moment; it hides custom
    ''' nozzles and sorts by Type, then Name.
    ''' </summary>
    Public ReadOnly Property NozzleView As ListCollectionView
        Get
            Dim TempNozzel As New Model.Nozzle(Name:=Nothing, Custom:=False, GroupId:=Nothing, Id:=Nothing, Manufacturer:=Nothing, Type:=0, UpdatedOn:=Nothing, Version:=Nothing)

            If _NozzelView Is Nothing Then
                _NozzelView = New ListCollectionView(NozzleList)
                _NozzelView.Filter = AddressOf NozFilter.FilterForDevice
                _NozzelView.SortDescriptions.Add(New ComponentModel.SortDescription("Type", ComponentModel.ListSortDirection.Ascending))
                _NozzelView.SortDescriptions.Add(New ComponentModel.SortDescription("Name", ComponentModel.ListSortDirection.Ascending))
            End If
            Return _NozzelView
        End Get
    End Property


    Public Property SpruehGeraete As New ObjectModel.ObservableCollection(Of VmSpruehGeraet)
    Public Property AnlagenListe As New ObjectModel.ObservableCollection(Of VmSmSpField)

    Public Property FahrerListe As New ObjectModel.ObservableCollection(Of VmSmSpMitarbeiter)

    Public Property Betrieb As Model.ModelClient

    Public Property Programme As New ObjectModel.ObservableCollection(Of Datenmodel.GrundDaten.SpruehProgramme.SpruehProgramm)

    ''' <summary>
    ''' Filled from the manufacturer list with IDKey and Name; each VmSpruehGeraet is given this
    ''' same collection instance.
    ''' </summary>
    Public Property Hersteller As New ObjectModel.ObservableCollection(Of ListItem)

End Class

End Namespace
