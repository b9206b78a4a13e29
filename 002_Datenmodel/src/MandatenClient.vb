' Keeps the list of linked clients loaded from the server over HTTP, along with two filtered views
' of it: confirmed accepted clients sorted by name, and confirmed open requests. It also handles
' consent and linking requests, creates a local folder for each client, and switches the active
' client by resetting and reloading the shared Daten model. It moves client databases in
' background tasks and reports the number still running to the UI thread. The constructor must set
' ConString before any method that builds a client folder from it.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Data
Imports System.Windows.Threading
Imports Newtonsoft.Json

Public Class MandatenClient

    ''' <summary>
    ''' Field initialisers run before the constructor body, so the first constructor replaces this
    ''' instance with its argument, while the Boolean constructor keeps it.
    ''' </summary>
    Dim DModell As Daten = Daten.Instance(0)

    Public Sub New(Datenmodel As Daten, BetriebsID As Integer, ConnectionString As String)

        DModell = Datenmodel
        MandantenID = BetriebsID
        ConString = ConnectionString
        ' Both views wrap the same MandantenListe, which its initialiser creates before this body
        ' runs. They differ only in their filter's Angenommen value, so each confirmed, undeleted
        ' client shows in exactly one of them.
        MandantenView = New ListCollectionView(MandantenListe)
        AnfrageView = New ListCollectionView(MandantenListe)
        MandantenView.Filter = New Predicate(Of Object)(AddressOf MandantFilter.Filter)
        MandantenView.SortDescriptions.Add(New SortDescription("Name", ListSortDirection.Ascending))
        AnfrageView.Filter = New Predicate(Of Object)(AddressOf AnfrageFilter.Filter)
        ' On any status other than ok, NeuMandantenRechte stays Nothing.
        Dim httpResult As Stuff.HttpResult = Stuff.Http.getHttp("Mandanten/NeuRechte")
        If httpResult.status = Stuff.HttpStatus.ok Then
            _NeuMandantenRechte = New NeuMandantenRechte().fromJson(httpResult.data)
        End If
    End Sub

    Public Class MandantenFilter
        Public Angenommen As Boolean = True

        Public Function Filter(item As Object) As Boolean
            Dim M = TryCast(item, MandantenClient)
            ' Items that are not MandantenClient are rejected. Unconfirmed or deleted clients show
            ' in neither view.
            Return M IsNot Nothing AndAlso M.Angenommen = Angenommen AndAlso M.Bestaetigt AndAlso Not M.Geloescht
        End Function
    End Class

    ''' <summary>
    ''' Sets nothing beyond the field initialisers, so ConString, MandantenID and both views stay
    ''' unset.
    ''' </summary>
    Public Sub New(IstLandwirt As Boolean)
    End Sub

    Dim MandantFilter As New MandantenFilter
    Dim AnfrageFilter As New MandantenFilter With {.Angenommen = False}

    Public Property MandantenID As Integer
    Public ReadOnly Property NeuMandantenRechte As NeuMandantenRechte
    Dim ConString As String

    Public Function OnItemToServer(client As MandantenClient, Optional config As ProFluraConfiguration = Nothing) As Integer

        ' Stamps the client with this instance's MandantenID before sending, so the server links
        ' it to this owner.
        client.MandatenId = MandantenID

        ' The body is concatenated by hand, e.g. {"client": {...}, "config": {...}}, so toJson
        ' must return a complete JSON object.
        Dim body As String = "{""client"": " & client.toJson

        If config IsNot Nothing Then
            body &= ", ""config"": " & config.toJson
        End If

        body &= "}"
        Dim res = Stuff.Http.postHttp("Mandanten/ClientenDaten", body)
        If res.status = Stuff.HttpStatus.ok Then
            ' Uses the server's copy, not the passed client, so the new Id is the one the server
            ' assigned.
            Dim NeuerMandant = DirectCast(New MandantenClient().fromJson(res.data), MandantenClient)
            If Not Directory.Exists(Path.Combine(MandantenPfad, "Mandanten", NeuerMandant.Id.ToString)) Then
                Directory.CreateDirectory(Path.Combine(MandantenPfad, "Mandanten", NeuerMandant.Id.ToString))
            End If
            MandantenListe.Add(NeuerMandant)
            Return NeuerMandant.BetriebsId
        End If
        ' Return Nothing in an Integer function yields 0, so callers see 0 on failure.
        Return Nothing
    End Function

    ''' <summary>
    ''' Takes the first ';' segment beginning exactly with "Data Source=", then keeps the text after
    ''' '=' up to "DataBase". For example, "Data Source=C:\Daten\DataBase.accdb" gives "C:\Daten\".
    ''' With no such segment it returns "", and the client folders become relative paths. If
    ''' "DataBase" is absent, IndexOf returns -1 and Substring throws.
    ''' </summary>
    Private Function MandantenPfad() As String
        Dim Text = ConString.Split(";")
        Dim Find = ""
        For Each s In Text
            If s.StartsWith("Data Source=") Then
                Dim part = s.Split("=")
                Dim i = part(1).IndexOf("DataBase")
                Find = part(1).Substring(0, i)
                Exit For
            End If
        Next
        Return Find
    End Function

    '################# Mandantenliste laden ###################

    Public Property MandantenListe As New Global.System.Collections.ObjectModel.ObservableCollection(Of MandantenClient)

    ' The views are held as Object, so the class loads where the WPF assemblies are missing.
    Private _MandantenView As Object
    Private _AnfrageView As Object
    Public Property MandantenView As ListCollectionView
        Get
            Return _MandantenView
        End Get
        Set(value As ListCollectionView)
            _MandantenView = value
        End Set
    End Property
    Public Property AnfrageView As ListCollectionView
        Get
            Return _AnfrageView
        End Get
        Set(value As ListCollectionView)
            _AnfrageView = value
        End Set
    End Property

    Public Sub MandantenListeLaden()
        Dim res = Stuff.Http.getHttp("Mandanten/Clientenliste")
        ' Appends to the existing list without clearing it, so each call adds the received entries
        ' again.
        If res.status <> Stuff.HttpStatus.ok OrElse String.IsNullOrWhiteSpace(res.data) Then Exit Sub
        Dim mandanten = DirectCast(JsonConvert.DeserializeObject(res.data, GetType(List(Of MandantenClient))), List(Of MandantenClient))
        If mandanten Is Nothing Then Exit Sub
        For Each M In mandanten
            MandantenListe.Add(M)
        Next
    End Sub

    Public Sub MitMandantenverwaltungVerbinden(MandID As Integer)
        ' The Integer id is converted to String for the query dictionary.
        Dim res = Stuff.Http.getHttp("Mandanten/MandantenDaten", New Dictionary(Of String, String) From {{"Id", MandID}})
        ' Only empty data is checked here: any non-blank response, whatever its status, is parsed
        ' as a partner.
        If Not String.IsNullOrWhiteSpace(res.data) Then
            Dim M = DirectCast(New MandantenClient().fromJson(res.data), MandantenClient)
            Dim msg = "Soll dem Partner:" & vbNewLine & vbNewLine & M.Name & vbNewLine & M.Firma & vbNewLine & M.PLZ & " " & M.Ort & vbNewLine & vbNewLine & "Zugriff auf meine Daten gewährt werden?"
            msg &= vbNewLine & vbNewLine & "Sie können diesen Zugriff jederzeit wiederrufen."
            If MsgBox(msg, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "ProFlura") = MsgBoxResult.Yes Then
                Dim neuerClient = NeuenClientAnlagen(MandID)
                If neuerClient IsNot Nothing Then
                    ' Added only if BeraterListe has already been read. OnBeraterVerknuepfung
                    ' resets the cache to Nothing.
                    _BeraterListe?.Add(neuerClient)
                End If
            End If
        Else
            MsgBox("Es gibt keine Organisation mit der Nummer" & vbNewLine & "'" & MandID & "'." & vbNewLine & "Bitte prüfen Sie die Eingabe und versuchen es erneut!", MsgBoxStyle.Information, "ProFlura")
        End If
    End Sub

    '#################### Client versetzen #################################

    Public Sub UmziehenMandaten()
        If Datenbank.Mysql.testAWSPort Then
            UmZugliste = New List(Of Integer)
            Task.Delay(1000)
            For Each M In MandantenListe
                Dim Config = ClientConfigLesen(M.BetriebsId)
                If Config IsNot Nothing Then
                    ' Only clients whose database server path contains this host are queued. Each
                    ' one is added to UmZugliste before its task starts, so the count already
                    ' includes it when the task later removes it.
                    If Config.DBServerPfad.Contains("domainxyz.de") Then
                        SyncLock UmzugLock
                            UmZugliste.Add(Config.Betrieb)
                        End SyncLock
                        UmzugZahl()
                        Task.Run(Function() ClientUmziehen(Config))
                    End If
                End If
            Next
        Else
            Dim msg = "Mandantenversin " & MandantenID & " hat keinen Zugriff auf Port 3306 bei AWS!"
            Print.Fehler(msg)
            MsgBox(msg, MsgBoxStyle.Critical)
        End If
    End Sub

    Private UmZugliste As List(Of Integer)
    Private ReadOnly UmzugLock As New Object
    ''' <summary>
    ''' Reports the queue size to the model on the UI thread. For example, with three moves queued
    ''' and one finished it calls OnClientUmzug(True, 2), and after the last one (False, 0).
    ''' </summary>
    Private Sub UmzugZahl()
        Dim dispatcher As Dispatcher = DModell.Dispatcher

        If dispatcher Is Nothing OrElse dispatcher.CheckAccess() Then
            ' Wir sind im UI-Thread oder kein Dispatcher angegeben
            Dim anzahl As Integer
            SyncLock UmzugLock
                anzahl = UmZugliste.Count
            End SyncLock
            DModell.OnClientUmzug(anzahl > 0, anzahl)
        Else
            ' Wir sind nicht im UI-Thread, also stellen wir den Aufruf an den UI-Thread aus
            dispatcher.Invoke(System.Windows.Threading.DispatcherPriority.Send, New Action(AddressOf UmzugZahl))
        End If
    End Sub

    ''' <summary>
    ''' The yield lets Task.Run return before the request starts. The entry is removed and the count
    ''' updated whether or not the request failed; only status fehler is logged.
    ''' </summary>
    Private Async Function ClientUmziehen(Config As ProFluraConfiguration) As Task
        Await Task.Delay(1)
        Dim res = Stuff.Http.getHttp("DB/CreateDatabase", Nothing, True, Config.Token)
        If res.status = Stuff.HttpStatus.fehler Then
            Print.Fehler("Mandantenversion " & res.message)
        End If
        SyncLock UmzugLock
            UmZugliste.Remove(Config.Betrieb)
        End SyncLock
        UmzugZahl()
    End Function

    ''' <summary>
    ''' Authenticates with FKey when one is set, otherwise with user name and password. The
    ''' requested Betrieb number is sent as text, and the first tuple item is the configuration.
    ''' </summary>
    Public Function ClientConfigLesen(Betrieb As Integer) As ProFluraConfiguration
        Dim param = New Dictionary(Of String, String)
        If Not String.IsNullOrWhiteSpace(DModell.LoginDaten.FKey) Then
            param("FKey") = DModell.LoginDaten.FKey
        Else
            param("UserName") = DModell.LoginDaten.UserName
            param("Password") = DModell.LoginDaten.Password
        End If
        param("betrieb") = Betrieb
        Return Stuff.Http.getAuthentication(param).Item1
    End Function

    ''' <summary>
    ''' Sends the current business's contact data plus the partner id. The result relies on fromJson
    ''' filling the new instance in place.
    ''' </summary>
    Public Function NeuenClientAnlagen(MandatenId As Integer) As MandantenClient
        Dim param = New Dictionary(Of String, String)
        param("Name") = DModell.AktuellerBetrieb.Kontakt.Name
        param("Vorname") = DModell.AktuellerBetrieb.Kontakt.Vorname
        param("PLZ") = DModell.AktuellerBetrieb.Kontakt.PLZ
        param("Ort") = DModell.AktuellerBetrieb.Kontakt.Ort
        param("MandatenId") = MandatenId
        Dim res = Stuff.Http.postHttp("Mandanten/ClientAnlegen", param)
        If res.status = Stuff.HttpStatus.ok Then
            Dim Client = New MandantenClient
            Client.fromJson(res.data)
            Return Client
        Else
            Return Nothing
        End If

    End Function

    Public Sub OnBeraterVerknuepfung(value As Boolean, Betreuer As MandantenClient)
        Betreuer.Bestaetigt = value
        ' The response is not checked. Clearing the cache makes the next read of BeraterListe the
        ' only source of the list.
        Dim res = Stuff.Http.postHttp("Mandanten/ClientZustimmung", Betreuer.toJson)
        _BeraterListe = Nothing
    End Sub

    Public Sub OnClientVerknuepfen(value As Boolean, Betrieb As MandantenClient)
        Betrieb.Angenommen = value
        Dim res = Stuff.Http.postHttp("Mandanten/BetreuerZustimmung", Betrieb.toJson)
        If res.status <> Stuff.HttpStatus.ok Then Exit Sub
        Betrieb.fromJson(res.data)
        Dim s = Path.Combine(MandantenPfad, "Mandanten", Betrieb.Id.ToString)
        If Not Directory.Exists(s) Then
            Directory.CreateDirectory(s)
        End If
        ' Removing and re-adding the entry makes both views apply their filters to it again, so a
        ' client accepted here moves from AnfrageView to MandantenView.
        Dim l = MandantenListe.FirstOrDefault(Function(M) M.Id = Betrieb.Id)
        If l IsNot Nothing Then
            MandantenListe.Remove(l)
        End If
        MandantenListe.Add(Betrieb)
    End Sub

    Private _BetriebGeladen As Boolean
    Public Property BetriebGeladen() As Boolean
        Get
            Return _BetriebGeladen
        End Get
        Set(ByVal value As Boolean)
            _BetriebGeladen = value

        End Set
    End Property

    Dim _AktuellerMandant As MandantenClient
    Public Property AktuellerMandant As MandantenClient
        Get

            Return _AktuellerMandant
        End Get
        Set(value As MandantenClient)
            ' Setting Nothing compares against an empty nullable, which is not True. It therefore
            ' still resets BetriebGeladen and raises OnMandantWechel, but leaves _AktuellerMandant
            ' unchanged.
            If DModell.BetriebsId = value?.BetriebsId Then
                Exit Property
            End If
            BetriebGeladen = False
            If _AktuellerMandant IsNot Nothing Then

                DModell.OnMandantWechel()
            End If
            If value IsNot Nothing Then
                ' Services are stopped unless the open business is the new client's owner, i.e.
                ' its MandatenId.
                If DModell.BetriebsId <> value.MandatenId Then
                    DModell.DiensteStoppen()
                End If
                _AktuellerMandant = value
                DModell.BetriebsId = _AktuellerMandant.BetriebsId
                DModell.OnConfigMandantLesen(ClientConfigLesen(_AktuellerMandant.BetriebsId))
                ' DatenLaden is an Async Sub and is not awaited, so BetriebGeladen turns True only
                ' after this setter has returned.
                DatenLaden()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Callback for Init: raises the profile query on the model and always reports success.
    ''' </summary>
    Private Function ProfilErfragen() As Boolean
        DModell.OnPrfofilAbfrage()
        Return True
    End Function


    Private _BeraterListe As ObjectModel.ObservableCollection(Of MandantenClient)
    ''' <summary>
    ''' Every read fetches the list again and replaces the cached collection, so bindings get a new
    ''' instance. If the data yields no list, the collection is empty.
    ''' </summary>
    Public ReadOnly Property BeraterListe As ObjectModel.ObservableCollection(Of MandantenClient)
        Get
            _BeraterListe = New ObjectModel.ObservableCollection(Of MandantenClient)
            Dim httpResult = Stuff.Http.getHttp("Mandanten/BetreuerListe")
            Dim betreuer = DirectCast(JsonConvert.DeserializeObject(httpResult.data, GetType(List(Of MandantenClient))), List(Of MandantenClient))
            If betreuer IsNot Nothing Then
                For Each b In betreuer
                    _BeraterListe.Add(b)
                Next
            End If

            Return _BeraterListe
        End Get
    End Property


#Region "Daten übertragen"
    ''' <summary>
    ''' Drops the previous business's collections and closes both connections before Init, so Init
    ''' opens fresh ones for ProgrammConfig.Betrieb.
    ''' </summary>
    Public Async Sub DatenLaden()

        DModell._BetriebsCollection = Nothing
        DModell.Tabellen.TabellenListe.Clear()

        DModell.Grunddaten = New Grunddaten.Grunddaten(DModell)
        DModell.Betriebsmittel = New Betriebsmittel.Betriebsmittel()
        DModell.Buchungen = New Buchen.Buchungen()

        DModell.Access?.Close()
        DModell.Mysql?.Close()

        Dim _OK As Boolean = Await DModell.Init(AddressOf ProfilErfragen, DModell.ProgrammConfig.Betrieb, False, False)

        ' Settings and the display value are copied only after a successful Init. BetriebsId
        ' change notification is raised in every case so bindings update.
        If _OK Then

            DModell.ReloadSettings()
            DModell.Grunddaten.SchlagAnzeigeOptionen.Anzeigewert = DModell.AktuelleSettings.AnzeigeWert
            BetriebGeladen = True

            DModell.OnMandantGeladen()
        End If
        DModell.OnPropertyChanged("BetriebsId")
    End Sub



#End Region
End Class
