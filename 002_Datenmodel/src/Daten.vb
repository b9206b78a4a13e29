' Holds the whole data model as one process-wide instance: the table registry, the loaded
' subsystems (Grunddaten, Betriebsmittel, Buchungen, Lagerung) and the MySQL and Access
' connections. It also relays the subsystems' notifications as its own events. Init is the central
' path. It picks a database kind for the app and rest data groups, first for the existing data and
' then for the target. It checks that the server and files can be reached, connects, and loads the
' subsystems in a fixed order. When existing and target storage differ, it writes every table to
' the target, rebuilds the subsystems and runs Init again. Settings, the current Betrieb and the
' Betrieb list are resolved lazily on first read. DiensteStarten, called at the end of Init,
' starts the Updater and allows the 15-minute inactivity timer to be restarted by UI activity.
Imports System.Net
Imports System.Windows
Imports Datenmodel.Datenbank
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Instagramm
Imports Datenmodel.GrundDaten.Liegenschaft
Imports Datenmodel.GrundDaten.Mitarbeitende
Imports Datenmodel.GrundDaten.Settings
Imports Datenmodel.GrundDaten.UserSettings
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stuff
Imports System.Net.Sockets

Partial Public NotInheritable Class Daten
    Implements ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Created by OnTimerStart and discarded by OnTimerStop. As a DispatcherTimer its Tick runs on
    ''' the dispatcher thread that created it.
    ''' </summary>
    Private WithEvents LangZeitTimer As System.Windows.Threading.DispatcherTimer
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Public so the subsystems can notify bindings through this instance; value is the property
    ''' name, and handlers run synchronously.
    ''' </summary>
    Public Sub OnPropertyChanged(value As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(value))
    End Sub


    ''' <summary>
    ''' Once the shared instance is marked as server it stays so, because createInstance only ORs
    ''' the new flag in.
    ''' </summary>
    Public IstServer As Boolean = False
    Private istCreated As Boolean = False
    ''' <summary>
    ''' Server calls with betrieb 0 get the shared instance. Server calls with a nonzero betrieb get
    ''' a brand-new instance on every call, which is not cached. Client calls get the shared
    ''' instance with its Stammdaten built once.
    ''' </summary>
    Public Shared Function createInstance(ByVal Server As Boolean, Optional betrieb As Integer = 0) As Daten
        Dim ret = _instance.Value
        ' Runs before the branch, so even a server call that returns a fresh instance leaves the
        ' shared one flagged as server.
        ret.IstServer = Server OrElse ret.IstServer
        If Server Then
            If betrieb = 0 Then
                Print.LogLokal("Datenmodel -> createInstance: ohne Betrieb")
                Return ret
            End If
            ' A new instance runs all field initializers again (its own Tabellen, Updater,
            ' connections) and gets no Stammdaten. Because its _BetriebsId is still 0, the
            ' BetriebsId setter leaves Mysql.betrieb at the constructed 0.
            Dim r As New Daten
            r.BetriebsId = betrieb
            r.IstServer = Server
            Return r
        Else
            ' istCreated makes sure Stammdaten is constructed only on the first client call; later
            ' calls return the same object.
            If Not ret.istCreated Then
                ret.Stammdaten = New Stammdaten.Stammdaten(Server)
                ret.istCreated = True
            End If
            Return ret
        End If

    End Function

    ''' <summary>
    ''' Always reads the shared instance, never a per-Betrieb server instance. The result stays
    ''' Nothing until a client-mode createInstance has run.
    ''' </summary>
    Public Shared Function getStammdaten() As Datenmodel.Stammdaten.Stammdaten
        Return _instance.Value.Stammdaten
    End Function

#Region "Konstruktion +Propertys"

    ''' <summary>
    ''' ExecutionAndPublication runs the factory at most once even when several threads touch Value
    ''' first, so they all share one object.
    ''' </summary>
    Private Shared ReadOnly _instance As New Lazy(Of Daten)(Function() New Daten,
                                                                    System.Threading.LazyThreadSafetyMode.ExecutionAndPublication)
    ''' <summary>
    ''' Private, so new instances come only from the Lazy factory or from createInstance's server
    ''' branch.
    ''' </summary>
    Private Sub New()

    End Sub

    ''' <summary>
    ''' betrieb only controls the log line: the shared instance is returned whatever value is
    ''' passed.
    ''' </summary>
    Public Shared ReadOnly Property Instance(Optional betrieb As Integer = 0) As Daten
        Get
            Dim ret = _instance.Value
            If ret.IstServer AndAlso betrieb = 0 Then
                Print.LogLokal("Datenmodel -> Instance ohne Betrieb")
            End If
            Return ret
        End Get
    End Property

    ''' <summary>
    ''' Die gemeinsame Instanz, wie Instance
    ''' </summary>
    Public Shared ReadOnly Property Hauptdaten As Daten
        Get
            ' Calls Instance with betrieb 0, so on a server this read also writes the
            ' missing-Betrieb log line.
            Return Instance
        End Get
    End Property

    Public Shared ReadOnly Property isServer As Boolean
        Get
            Return _instance.Value.IstServer
        End Get
    End Property

    ''' <summary>
    ''' Field initializers run in declaration order inside the private constructor. Tabellen and
    ''' Grunddaten receive this instance before Stammdaten or ProgrammConfig are set.
    ''' </summary>
    Public Tabellen As New Datenbank.Tabellen(Me)
    Public Updater As New Updater
    Public Property Stammdaten As Stammdaten.Stammdaten
    Public Property Grunddaten As New GrundDaten.Grunddaten(Me)
    Public Property Betriebsmittel As New Betriebsmittel.Betriebsmittel
    Public Property Buchungen As New Buchen.Buchungen
    Public Property Lagerung As New Lagerung.Lagerung
    ''' <summary>
    ''' Until Init replaces it with one built from ProgrammConfig, this connection has betrieb 0 and
    ''' no server, user or password.
    ''' </summary>
    Public Mysql As New Datenbank.Mysql(DatenbankArt.Mysql, 0, Nothing, Nothing, Nothing, Nothing)
    Public Access As New Access(DatenbankArt.Access)
    ''' <summary>
    ''' Built fresh during Init for the older database. It is closed and set to Nothing again once
    ''' its data has been imported.
    ''' </summary>
    Public AccessALT As Access
    ''' <summary>
    ''' True only during the Init pass that imports the older database; it is cleared before the
    ''' recursive Init.
    ''' </summary>
    Public altesAccess As Boolean = False
    Public Property ProgrammStatus As ProgrammStatusValues
    Public Property ProgrammConfig As ProFluraConfiguration


    Private _BetriebsId As Integer = 0

    ''' <summary>
    ''' The setter passes a change on to Mysql.betrieb only when an earlier nonzero id existed.
    ''' Example: 0 to 5 leaves Mysql untouched, because Init builds Mysql with BetriebsId anyway. 5
    ''' to 7 sets Mysql.betrieb to 7 if it differs.
    ''' </summary>
    Public Property BetriebsId() As Integer
        Get
            Return _BetriebsId
        End Get
        Set(ByVal value As Integer)
            If Mysql IsNot Nothing AndAlso Mysql.betrieb <> value AndAlso _BetriebsId <> 0 Then
                Mysql.betrieb = value
            End If
            _BetriebsId = value
        End Set
    End Property

    ''' <summary>
    ''' Carries the progress, error and completion messages built by OnRaiseDatenEvent.
    ''' </summary>
    Public Event DatenEvent(arg As DatenEventParameter)
    Public Event SettingsAbfragen()


    Public Event BetriebWechsel(value As Betriebe.Betrieb)

    Public Event UpdateDurchgeführt()

    Public Event ElementUpdated(o As Object)

    ''' <summary>
    ''' Alle Daten vorhanden
    ''' </summary>
    ''' <remarks></remarks>
    Public Event MandantGeladen()

    Public Event MandantWechsel()
    ''' <summary>
    ''' Declared for subsystems to signal Pflanzenschutz numbers; this class does not raise it.
    ''' </summary>
    Public Event PSNachpflegen(Nummern As List(Of String))

    ''' <summary>
    ''' Fehler beim Upload, erneuter Upload dringend empfohlen
    ''' </summary>
    ''' <remarks></remarks>
    Public Event Datenfehler(o As Object)

    Public Event Restart()

    Public Event OberflaecheSperren(sperre As Boolean)

    Public Event TimerEvent()

    Public Event CloseError()

    Public Event ClientUmzug(value As Boolean, wert As Integer)

    ''' <summary>
    ''' Raised through OnRaiseError so subsystems can report exceptions with their call path and a
    ''' relevance number.
    ''' </summary>
    Public Event RaisError(ex As Exception, Aufrufhierachie As String, Relefanz As Integer)
    ''' <summary>
    ''' Not set in this class; callers assign it so work can be marshalled to the UI thread.
    ''' </summary>
    Public Dispatcher As System.Windows.Threading.Dispatcher
    ' Held as Object, so Daten loads where the WPF assemblies are missing.
    Private _MainWindow As Object
    Public Property MainWindow As Window
        Get
            Return _MainWindow
        End Get
        Set(value As Window)
            _MainWindow = value
        End Set
    End Property
    Dim BinAmLaden As Boolean
#End Region

#Region "EinstellungenLesen"
    Private _AktuelleSettings As UserSetting

    ''' <summary>
    ''' Lazy: the first read runs ReadAktuelleSettings. If that yields Nothing, every later read
    ''' tries again, which can ask for a profile again.
    ''' </summary>
    Public ReadOnly Property AktuelleSettings As UserSetting
        Get
            If _AktuelleSettings Is Nothing Then
                _AktuelleSettings = ReadAktuelleSettings()
            End If
            Return _AktuelleSettings
        End Get
    End Property

    ''' <summary>
    ''' Tests the cache without triggering a read, so it can be used before Init without side
    ''' effects.
    ''' </summary>
    Public ReadOnly Property HasAktuelleSettings As Boolean
        Get
            Return _AktuelleSettings IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Clearing first matters: ReadAktuelleSettings may end by returning _AktuelleSettings. Without
    ''' the reset, the old profile would come back when no setting matches.
    ''' </summary>
    Public Sub ReloadSettings()
        _AktuelleSettings = Nothing
        _AktuelleSettings = ReadAktuelleSettings()
    End Sub

    ''' <summary>
    ''' No reset here, so if no stored setting matches the current user the previous profile is
    ''' kept. The result is then pushed to bindings and to SettingsAbfragen handlers.
    ''' </summary>
    Public Sub OnAktuelleSettingChanged()
        _AktuelleSettings = ReadAktuelleSettings()
        OnPropertyChanged("AktuelleSettings")
        RaiseEvent SettingsAbfragen()
    End Sub

#End Region

#Region "Bilden Events"
    ''' <summary>
    ''' Only non-Nothing while Init runs PrüfeDatenbank. WithEvents wires its Progress and
    ''' CallExtern to the handlers at the end of this class for just that window.
    ''' </summary>
    Private WithEvents DataUpdate As PostDatenUpdate

    ''' <summary>
    ''' The MySQL close is outside the Try, so its exceptions reach the caller. Errors from closing
    ''' either Access database are swallowed, and the current Access file is still closed if the old
    ''' one's close succeeds.
    ''' </summary>
    Public Sub closeAll()
        If Mysql IsNot Nothing Then
            Mysql.Close()
        End If
        Try
            If AccessALT IsNot Nothing Then AccessALT.Close()
            If Access IsNot Nothing Then Access.Close()
        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "Global Stuff"

    ''' <summary>
    ''' Set by Init just before the subsystems load. It decides whether AktuellerBetrieb fills in a
    ''' default and whether ReadAktuelleSettings uses stored settings.
    ''' </summary>
    Public Property InitCompletet As Boolean = False

    Private _AktuellerBetrieb As Betriebe.Betrieb

    ''' <summary>
    ''' The setter always raises BetriebWechsel, even for the same value. The getter's own
    ''' defaulting does not raise it.
    ''' </summary>
    Public Property AktuellerBetrieb As Betriebe.Betrieb
        Set(value As Betriebe.Betrieb)
            _AktuellerBetrieb = value
            RaiseEvent BetriebWechsel(_AktuellerBetrieb)
        End Set
        Get
            ' Before Init this returns the stored value, possibly Nothing. Afterwards a missing
            ' value is filled from the settings' Startbetrieb, or else from the Betrieb whose key
            ' is built from number 1.
            If InitCompletet AndAlso _AktuellerBetrieb Is Nothing Then
                ' Reading AktuelleSettings here may itself trigger ReadAktuelleSettings and a
                ' profile query.
                If AktuelleSettings Is Nothing OrElse AktuelleSettings.Startbetrieb Is Nothing Then
                    _AktuellerBetrieb = Grunddaten.Betriebe(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Betrieb, 1, Nothing).Value)
                Else
                    _AktuellerBetrieb = AktuelleSettings.Startbetrieb
                End If
            End If
            Return _AktuellerBetrieb
        End Get
    End Property


    Private WithEvents _BetriebsBasisCollection As ObjectModel.ObservableCollection(Of Betriebe.Betrieb)

    ''' <summary>
    ''' Only additions are mirrored. Removals, replacements and resets of the source list leave
    ''' BetriebsCollection unchanged.
    ''' </summary>
    Private Sub _BetriebsBasisCollection_CollectionChanged(sender As Object, e As Collections.Specialized.NotifyCollectionChangedEventArgs) Handles _BetriebsBasisCollection.CollectionChanged
        If e.Action = Collections.Specialized.NotifyCollectionChangedAction.Add Then
            ' Until BetriebsCollection has been read, additions are ignored; the first read copies
            ' the whole source list anyway.
            If _BetriebsCollection IsNot Nothing Then

                For Each B In e.NewItems
                    Dim istNeu = False
                    ' istNeu is set when an item with the same id already exists. Only items
                    ' without a matching id are added, so the id is the dedup key, not the object
                    ' reference.
                    For Each BB As Betriebe.Betrieb In _BetriebsCollection
                        If BB.id = B.id Then
                            istNeu = True
                            Exit For
                        End If
                    Next
                    If Not istNeu Then
                        _BetriebsCollection.Add(B)
                    End If
                Next
            End If
        End If

    End Sub

    Friend _BetriebsCollection As ObjectModel.ObservableCollection(Of Betriebe.Betrieb)

    ''' <summary>
    ''' Built on first read as a separate ObservableCollection: the current BetriebsListe values are
    ''' copied, and later additions to the source arrive through the CollectionChanged handler.
    ''' </summary>
    Public ReadOnly Property BetriebsCollection As ObjectModel.ObservableCollection(Of Betriebe.Betrieb)
        Get
            If _BetriebsCollection Is Nothing Then
                ' The subscription is set before copying, so a Betrieb added during the copy is
                ' caught. The id check keeps it from appearing twice.
                _BetriebsBasisCollection = Grunddaten.Betriebe.BetriebsListe.DataCollection
                _BetriebsCollection = New ObjectModel.ObservableCollection(Of Betriebe.Betrieb)
                For Each B As Betriebe.Betrieb In Grunddaten.Betriebe.BetriebsListe.Values
                    _BetriebsCollection.Add(B)
                Next
            End If
            Return _BetriebsCollection
        End Get
    End Property

    Public Property AktuellesJahr As Integer

    Public Property HatZentraleDokumentAblage As Boolean

    Private _FTPCredntials As NetworkCredential

    ''' <summary>
    ''' Built once on first read and then reused.
    ''' </summary>
    Public ReadOnly Property FTPCredntials As NetworkCredential
        Get
            If _FTPCredntials Is Nothing Then
                _FTPCredntials = New NetworkCredential("<ftp-user>", "<ftp-password>")
            End If
            Return _FTPCredntials
        End Get
    End Property

    Private _FTPconnectionPfad As String

    ''' <summary>
    ''' Cached on first read with the BetriebsId of that moment: the path ends in that id's text,
    ''' for example 42 for Betrieb 42. A later BetriebsId change does not update it, and a read
    ''' while the id is still 0 keeps 0.
    ''' </summary>
    Public ReadOnly Property FTPconnectionPfad As String
        Get
            If String.IsNullOrWhiteSpace(_FTPconnectionPfad) Then
                _FTPconnectionPfad = "ftp://files.example/httpdocs/User/" & BetriebsId.ToString
            End If
            Return _FTPconnectionPfad
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Two-stage lookup by reference identity. First it looks for a template with exactly this
    ''' Kulturgruppe and Einsatzbereich. If none exists, it takes the first template for the group's
    ''' KulturKategorie with the same Einsatzbereich. It returns Nothing when neither exists.
    ''' </summary>
    Public Function GetErfassungsOption(KGruppe As KulturGruppen.KulturGruppe, EBereich As StammdatenMaster.StammdatenElement) As ErfassungsVorlagen.ErfassungsVorlage
        Dim ret = Grunddaten.ErfassungsVorlagen.VorlagenListe.Values.FirstOrDefault(Function(E) E.Kulturgruppe Is KGruppe AndAlso E.Einsatzbereich Is EBereich)
        If ret Is Nothing Then ret = Grunddaten.ErfassungsVorlagen.VorlagenListe.Values.FirstOrDefault(Function(E) E.KulturKategorie Is KGruppe.KulturKategorie AndAlso E.Einsatzbereich Is EBereich)
        Return ret
    End Function


    Public Property DatenPfad As String


    ''' <summary>
    ''' Maps a key type to the container object that owns those records, so generic code can resolve
    ''' a key without knowing the subsystem. A new UUIDArt needs a case here, otherwise it is logged
    ''' as unknown and Nothing is returned.
    ''' </summary>
    Public Function getObjectByUUIDArt(art As KeyFunktionen.UUIDArt) As DatenMaster
        Select Case art
            Case KeyFunktionen.UUIDArt.Gemarkung
                Return Grunddaten.Gemarkungen
            Case KeyFunktionen.UUIDArt.KulturGruppe
                Return Grunddaten.KulturGruppen
            Case KeyFunktionen.UUIDArt.Kultur
                Return Grunddaten.Kulturen
            Case KeyFunktionen.UUIDArt.Eigner
                Return Grunddaten.Eigentuemer
            Case KeyFunktionen.UUIDArt.Betrieb
                Return Grunddaten.Betriebe
            Case KeyFunktionen.UUIDArt.Schlag
                Return Grunddaten.Schlaege
            Case KeyFunktionen.UUIDArt.Klone
                Return Betriebsmittel.Klone
            Case KeyFunktionen.UUIDArt.ObstUnterlage
                Return Betriebsmittel.Unterlagen
            Case KeyFunktionen.UUIDArt.Sorte
                Return Betriebsmittel.Saatgut
            Case KeyFunktionen.UUIDArt.Flurstück
                Return Grunddaten.Flurstuecke
            Case KeyFunktionen.UUIDArt.GeoDaten
                Return Grunddaten.GeoDaten
            Case KeyFunktionen.UUIDArt.Maschine
                Return Grunddaten.Maschinen
            Case KeyFunktionen.UUIDArt.MaschinenKombi
                Return Grunddaten.MaschinenKombinationen
            Case KeyFunktionen.UUIDArt.Mitarbeiter
                Return Grunddaten.Mitarbeiter
            Case KeyFunktionen.UUIDArt.Arbeitsgang
                Return Grunddaten.Arbeitsgaenge
            Case KeyFunktionen.UUIDArt.Satz
                Return Grunddaten.SatzDaten
            Case KeyFunktionen.UUIDArt.Vorlage
                Return Buchungen.Vorlagen
            Case KeyFunktionen.UUIDArt.Mineraldünger
                Return Betriebsmittel.Mineralduenger
            Case KeyFunktionen.UUIDArt.Pflanzenschutzmittel
                Return Betriebsmittel.Pflanzenschutzmittel
            Case KeyFunktionen.UUIDArt.Wirtschaftdünger
                Return Betriebsmittel.Wirtschftsduenger
            Case KeyFunktionen.UUIDArt.Wasser
                Return Betriebsmittel.Wasser
            Case KeyFunktionen.UUIDArt.Zwischenfrucht
                Return Betriebsmittel.Zwischenfruechte
            Case KeyFunktionen.UUIDArt.BuchungsZuordnung
                ' Unlike the other cases, this returns the MapObject of the assignment list rather
                ' than the list itself.
                Return Buchungen.BuchungsZuordnungen.MapObject
            Case KeyFunktionen.UUIDArt.PSIndikation
                Return Betriebsmittel.PSIndikationen
            Case KeyFunktionen.UUIDArt.Kontrolle
                Return Grunddaten.KontrollWerte
            Case KeyFunktionen.UUIDArt.Düngebedarf
                Return Grunddaten.DuengeBedarfsWerte
            Case KeyFunktionen.UUIDArt.BodenProbe
                Return Grunddaten.BodenProben
            Case KeyFunktionen.UUIDArt.Sammelbuchung
                Return Buchungen.Sammelbuchungen
            Case KeyFunktionen.UUIDArt.Kontakt
                Return Grunddaten.Kontakte
            Case KeyFunktionen.UUIDArt.Betriebsmittel
                ' The Betriebsmittel key type resolves to the yearly start quantities, not to the
                ' whole Betriebsmittel subsystem.
                Return Betriebsmittel.JahresStartMengen
            Case KeyFunktionen.UUIDArt.PSWirkstoff
                Return Grunddaten.PSWirkstoffe
            Case KeyFunktionen.UUIDArt.ObstanlagenDaten
                Return Grunddaten.AnlagenDaten
            Case KeyFunktionen.UUIDArt.StoffstromEigenmaterial
                Return Grunddaten.StoffStromEigenmaterial
            Case KeyFunktionen.UUIDArt.BioDiversitaet
                Return Grunddaten.ObstBiodivers
            Case KeyFunktionen.UUIDArt.LagerStandort
                Return Lagerung.LagerStandorte
            Case KeyFunktionen.UUIDArt.LagerZelle
                Return Lagerung.LagerZellen
            Case KeyFunktionen.UUIDArt.LagerNutzung
                Return Lagerung.Lagernutzungen
            Case KeyFunktionen.UUIDArt.Terminal
                Return Grunddaten.Terminal
            ' Shares the GeoDaten container with the GeoDaten key type.
            Case KeyFunktionen.UUIDArt.GeoDetailLinie
                Return Grunddaten.GeoDaten
            Case KeyFunktionen.UUIDArt.MaschineISOxml
                Return Grunddaten.MaschinenISOxml
            Case KeyFunktionen.UUIDArt.IsoXmlBuchungsInfo
                Return Buchungen.IsoXmlBuchungsInfos
            Case KeyFunktionen.UUIDArt.TrackingSequenz
                Return Buchungen.TrackingSequenzen
            Case KeyFunktionen.UUIDArt.Verpackung
                Return Grunddaten.Verpackungen
            Case Else
                Print.Fehler("Datenmodel -> Daten -> getObjectByUUIDArt: UUIDArt " & art & " nicht gefunden")
                Return Nothing
        End Select
    End Function

#Region "Datenbank "
    ''' <summary>
    ''' An unknown kind is logged and answered with Mysql. AccessAlt returns Nothing before Init has
    ''' built it.
    ''' </summary>
    Public Function SQL(DatenbankArt As Datenbank.DatenbankArt) As Datenbank.SQLMaster
        Select Case DatenbankArt
            Case DatenbankArt.Mysql
                Return Mysql
            Case DatenbankArt.Access
                Return Access
            Case DatenbankArt.AccessAlt
                Return AccessALT
            Case Else
                Print.Fehler("Datenmodel -> Daten -> SQL: DatenbankArt nicht gefunden")
                Return Mysql
        End Select
    End Function

    ''' <summary>
    ''' Each backend that has at least one query receives the whole list, not a filtered subset. The
    ''' results are concatenated in backend order (MySQL, Access, AccessAlt), not in the order of
    ''' abfragen. A Nothing list, or a list holding only Nothing entries, returns Nothing.
    ''' </summary>
    Public Function Query(abfragen As List(Of Query), Optional nonQuery As Boolean = False, Optional Quiet As Boolean = False) As List(Of DataTable)
        If abfragen Is Nothing Then Return Nothing

        Dim hasMySQL As Boolean = False
        Dim hasAccess As Boolean = False
        Dim hasAccessAlt As Boolean = False

        For Each Q As Query In abfragen
            If Q Is Nothing Then Continue For
            If Q.DatenbankArt = DatenbankArt.Mysql Then
                hasMySQL = True
            End If
            If Q.DatenbankArt = DatenbankArt.Access Then
                hasAccess = True
            End If
            If Q.DatenbankArt = DatenbankArt.AccessAlt Then
                hasAccessAlt = True
            End If
        Next

        Dim ret As List(Of DataTable) = Nothing


        If hasMySQL Then
            ret = SQL(DatenbankArt.Mysql).Query(abfragen, nonQuery, Quiet)
        End If

        If hasAccess Then
            If ret Is Nothing Then
                ret = SQL(DatenbankArt.Access).Query(abfragen, nonQuery, Quiet)
            Else
                ret.AddRange(SQL(DatenbankArt.Access).Query(abfragen, nonQuery, Quiet))
            End If

        End If
        If hasAccessAlt Then
            If ret Is Nothing Then
                ret = SQL(DatenbankArt.AccessAlt).Query(abfragen, nonQuery, Quiet)
            Else
                ret.AddRange(SQL(DatenbankArt.AccessAlt).Query(abfragen, nonQuery, Quiet))
            End If
        End If
        ' Tables are registered with the Updater only after every backend has run. A query without
        ' a parent passes Nothing as its table.
        For Each QZ In abfragen
            If QZ Is Nothing Then Continue For
            If QZ.isUpdateInsert Then
                Updater.addTable(QZ.parent?.Tabelle)
            End If
        Next

        Return ret
    End Function


    ''' <summary>
    ''' Wraps the single query in a list. It returns the first table, or Nothing when the backend
    ''' produced none.
    ''' </summary>
    Public Function Query(abfrage As Query, Optional nonQuery As Boolean = False, Optional Quiet As Boolean = False) As DataTable
        Dim dtL = Query(New List(Of Query) From {abfrage}, nonQuery, Quiet)
        If dtL Is Nothing OrElse dtL.Count < 1 Then Return Nothing
        Return dtL.First
    End Function
#End Region


    ''' <summary>
    ''' Machine-wide data folder under the common application data directory; it is created on first
    ''' use, so callers can write to it at once.
    ''' </summary>
    Public Function Pfad() As String
        Dim pf = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "FENNETO-Solutions", "ProFlura")
        If Not System.IO.Directory.Exists(pf) Then
            System.IO.Directory.CreateDirectory(pf)
        End If

        Return pf

    End Function

    ''' <summary>
    ''' Same layout under the current user's roaming application data directory, also created if
    ''' missing.
    ''' </summary>
    Public Function PfadUserData() As String
        Dim pf = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "FENNETO-Solutions", "ProFlura")
        If Not System.IO.Directory.Exists(pf) Then
            System.IO.Directory.CreateDirectory(pf)
        End If

        Return pf

    End Function

    Private _LogedUser As Datenmodel.GrundDaten.Mitarbeitende.Mitarbeiter

    ''' <summary>
    ''' The setter raises PropertyChanged so bound views follow a login change.
    ''' </summary>
    Public Property LogedUser As Datenmodel.GrundDaten.Mitarbeitende.Mitarbeiter
        Get
            Return _LogedUser
        End Get
        Set(ByVal value As Datenmodel.GrundDaten.Mitarbeitende.Mitarbeiter)
            _LogedUser = value
            OnPropertyChanged("LogedUser")
        End Set
    End Property

    Friend Sub OnElementUpdate(ByVal o As Object)
        RaiseEvent ElementUpdated(o)
    End Sub

    Public Property IstSupportConfig As Boolean
    Private _DatenBankSichern As DatenbankSicherung

    ''' <summary>
    ''' Built on first read with the DatenPfad of that moment and then cached. DatenPfad is only set
    ''' in Init, so an earlier read fixes a Nothing path.
    ''' </summary>
    Public ReadOnly Property DatenBankSichern As DatenbankSicherung
        Get
            If _DatenBankSichern Is Nothing Then
                _DatenBankSichern = New DatenbankSicherung(DatenPfad)
            End If
            Return _DatenBankSichern
        End Get
    End Property

#Region "Events"
    ''' <summary>
    ''' Always returns True; Gesamt -1 is the default when no total is known.
    ''' </summary>
    Friend Function OnRaiseDatenEvent(Typ As DatenEventTyp, Text As String,
                                      Optional Aktuell As Integer = 0, Optional Gesamt As Integer = -1, Optional ArgumentObjekt As Object = Nothing) As Boolean
        Dim Args As New DatenEventParameter With {.EventTyp = Typ, .Text = Text, .Aktuell = Aktuell, .Gesamt = Gesamt, .ArgumentObjekt = ArgumentObjekt}
        RaiseEvent DatenEvent(Args)
        Return True
    End Function
#End Region


    ''' <summary>
    ''' Highest QS number of the current Betrieb over its Schlaege and over Satz entries whose
    ''' Schlag belongs to it, never below 100. Example: Schlag maximum 87 and Satz maximum 120 give
    ''' 120; maxima 40 and 0 give 100.
    ''' </summary>
    Public Function GetLastQSNummer() As Integer
        Dim ret = (From S In Grunddaten.Schlaege.SchlagListe.Values Where S.Betrieb Is AktuellerBetrieb Select S.QSNummer).Max
        Dim Setze As Integer
        ' With an empty SatzListe, Setze stays 0; DefaultIfEmpty also yields 0 when no Satz
        ' belongs to the Betrieb.
        If Grunddaten.SatzDaten.SatzListe.Count > 0 Then
            Setze = (From s In Grunddaten.SatzDaten.SatzListe.Values Where s.Schlag?.Betrieb IsNot Nothing AndAlso s.Schlag.Betrieb Is AktuellerBetrieb Select s.QSNummer).DefaultIfEmpty.Max
        End If
        If Setze > ret Then ret = Setze
        If ret < 100 Then
            ret = 100
        End If
        Return ret
    End Function


    ''' <summary>
    ''' Assigned in Init after Grunddaten has loaded. Any change to the stored settings then
    ''' triggers ReloadSettings.
    ''' </summary>
    Private WithEvents _UserSettingsDatacollection As ObjectModel.ObservableCollection(Of UserSetting)

    ''' <summary>
    ''' Three stages. A Mandanten build before Init gets an unsaved setting without a parent. An
    ''' empty settings list gets a default named user:machine, saved unless the table still lives in
    ''' the old Access database. Otherwise it returns the first setting whose Zuordnungen contain
    ''' the current user and machine.
    ''' </summary>
    Private Function ReadAktuelleSettings() As UserSetting
        If Not InitCompletet AndAlso IstMandantenVersion Then
            Dim tmpSetting As New UserSetting(Nothing)

            Return tmpSetting
        End If

        If Grunddaten.UserSettings Is Nothing Then Return Nothing
        If Grunddaten.UserSettings.SettingsListe.Count = 0 Then
            Dim tmpSetting As New UserSetting(Grunddaten.UserSettings)
            tmpSetting.Name = Environment.UserName & ":" & Environment.MachineName
            tmpSetting.Zuordnungen = Environment.UserName & ":" & Environment.MachineName
            If Not Grunddaten.UserSettings.Tabelle.AccessAlt Then
                tmpSetting.Speichern(True, True, Nothing)
            End If
            Return tmpSetting
        End If

        Try
            For Each S As UserSetting In Grunddaten.UserSettings.SettingsListe.Values
                ' Zuordnungen holds user:machine pairs separated by §. Example: u1:M1§u2:M2
                ' matches user u2 on machine M2 through its second pair.
                Dim Liste1 As String() = S.Zuordnungen.Split(CType("§", Char))
                For Each Z In Liste1
                    Dim Liste2 As String() = Z.Split(Char.Parse(":"))
                    ' A pair without a colon makes Liste2(1) throw. The Catch then ends the search
                    ' for all remaining settings, not just that pair.
                    If Liste2(0) = Environment.UserName AndAlso Liste2(1) = Environment.MachineName Then
                        Return S
                    End If
                Next
            Next
        Catch ex As Exception

        End Try


        ' Init assigns ProfilAbfragen from its argument on every call; the nested Init passes
        ' none, so then nobody is asked. The cached profile is returned only if one was set
        ' meanwhile, otherwise Nothing.
        ProfilAbfragen?.Invoke(True)

        Return _AktuelleSettings
    End Function

    ''' <summary>
    ''' Every add, remove or change in the stored settings list re-resolves the current profile.
    ''' </summary>
    Private Sub _UserSettingsDatacollection_CollectionChanged(sender As Object, e As Collections.Specialized.NotifyCollectionChangedEventArgs) Handles _UserSettingsDatacollection.CollectionChanged
        ReloadSettings()
    End Sub

    Friend Sub OnUpdateDone()
        RaiseEvent UpdateDurchgeführt()
    End Sub

    ''' <summary>
    ''' Replaced on every Init call, so after the recursive Init with Nothing the profile query is
    ''' gone.
    ''' </summary>
    Private ProfilAbfragen As Func(Of Boolean, Boolean)
    ''' <summary>
    ''' Limits the DatenStandort rewrites for values 4, 11 and 12 to the first Init of this
    ''' instance.
    ''' </summary>
    Private FirtsRun As Boolean = True

    Public SupportConfiguration As SupportConfigNeu

    Public httpToken As String = ""

    Friend IstAltesProFlura As Boolean

    Private istAbgefragt As Boolean

    ''' <summary>
    ''' Returns Nothing when startup is aborted (port closed, database missing, user cancel) and
    ''' False when it is stopped by an old database or a lock. It returns True otherwise, including
    ''' after a failed subsystem load that raised CloseError.
    ''' </summary>
    Public Async Function Init(Profilabfrage As Func(Of Boolean, Boolean), BetriebID As Integer, Optional reset As Boolean = False, Optional AltPF As Boolean = False) As Task(Of Boolean?)
        Print.LogLokal("")
        Print.LogLokal("")
        Print.LogLokal("Datenmodel -> Daten -> Init: ProFlura wird gestartet ...")
        ' Stored even when Nothing. ReadAktuelleSettings calls it when no stored setting matches.
        ProfilAbfragen = Profilabfrage


        IstAltesProFlura = AltPF

        ' Without a configuration, all four data groups use the server location.
        If ProgrammConfig Is Nothing Then
            ProgrammConfig = New ProFluraConfiguration With {.DatenAppBestand = DatenPfade.ProFluraServer, .DatenRestBestand = DatenPfade.ProFluraServer, .DatenAppNeu = DatenPfade.ProFluraServer, .DatenRestNeu = DatenPfade.ProFluraServer}
        End If

        ' ProgrammConfig stores these locations as DatenPfade values one lower than the matching
        ' DatenbankArt. Adding 1 converts them, and the write-back after a move subtracts 1 again.
        Dim DatenAppBestand As DatenbankArt = CType(ProgrammConfig.DatenAppBestand + 1, DatenbankArt)
        Dim DatenRestBestand As DatenbankArt = CType(ProgrammConfig.DatenRestBestand + 1, DatenbankArt)

        Dim DatenAppNeu As DatenbankArt = CType(ProgrammConfig.DatenAppNeu + 1, DatenbankArt)
        Dim DatenRestNeu As DatenbankArt = CType(ProgrammConfig.DatenRestNeu + 1, DatenbankArt)

        ' Rebuilt from the configured server and the current BetriebsId, then closed at once so
        ' the later Connect starts from a closed connection.
        Mysql = New Datenbank.Mysql(DatenbankArt.Mysql, BetriebsId, ProgrammConfig.DBServerPfad, ProgrammConfig.DBServerUser, ProgrammConfig.DBServerPWD, Nothing)
        Mysql?.Close()

        If SupportConfiguration IsNot Nothing Then
            IstSupportConfig = True
            reset = False
            ' Asked once per instance: istAbgefragt keeps the recursive Init from asking again.
            ' Answering No switches to DatenStandort 0, so the configured locations apply.
            If SupportConfiguration.DatenStandort > 2 AndAlso Not istAbgefragt Then
                If MsgBox("Daten auf dem Serverüberschreiben?" & vbNewLine & vbNewLine & "Betrieb: " & BetriebsId & vbNewLine & vbNewLine & "(Nein startet mit Datenstandort=0)", vbQuestion + vbYesNo) = vbNo Then
                    SupportConfiguration.DatenStandort = 0
                End If
                istAbgefragt = True
            End If
            ' DatenStandort overrides the configured locations. 0 keeps them. Any value below 4
            ' (other than 0) becomes the DatenbankArt for all four groups. 4, 11 and 12 set a
            ' source differing from the target, which forces a move. 21 is a mixed layout with no
            ' move, and any other value keeps the configuration.
            If SupportConfiguration.DatenStandort = 0 Then
                'Alles normal

            ElseIf SupportConfiguration.DatenStandort < 4 Then
                DatenAppBestand = CType(SupportConfiguration.DatenStandort, DatenbankArt)
                DatenRestBestand = DatenAppBestand
                DatenAppNeu = DatenAppBestand
                DatenRestNeu = DatenAppBestand
            ElseIf SupportConfiguration.DatenStandort = 4 Then
                ' After the first move the value becomes 2, so the recursive Init maps all four
                ' groups to 2, source equals target, and no second move starts.
                If FirtsRun Then
                    FirtsRun = False
                    SupportConfiguration.DatenStandort = 2
                End If
                DatenAppBestand = DatenbankArt.Access
                DatenRestBestand = DatenbankArt.Access
                DatenAppNeu = DatenbankArt.Mysql
                DatenRestNeu = DatenbankArt.Mysql
            ElseIf SupportConfiguration.DatenStandort = 21 Then
                DatenAppBestand = DatenbankArt.Mysql
                DatenRestBestand = DatenbankArt.Access
                DatenAppNeu = DatenbankArt.Mysql
                DatenRestNeu = DatenbankArt.Access
            ElseIf SupportConfiguration.DatenStandort = 11 Then
                ' Rewritten to 21, the layout this move produces (app data on MySQL, rest on
                ' Access), so the recursive Init finds nothing left to move.
                If FirtsRun Then
                    FirtsRun = False
                    SupportConfiguration.DatenStandort = 21
                End If
                DatenAppBestand = DatenbankArt.Access
                DatenRestBestand = DatenbankArt.Access
                DatenAppNeu = DatenbankArt.Mysql
                DatenRestNeu = DatenbankArt.Access
            ElseIf SupportConfiguration.DatenStandort = 12 Then
                If FirtsRun Then
                    FirtsRun = False
                    SupportConfiguration.DatenStandort = 21
                End If
                DatenAppBestand = DatenbankArt.Mysql
                DatenRestBestand = DatenbankArt.Mysql
                DatenAppNeu = DatenbankArt.Mysql
                DatenRestNeu = DatenbankArt.Access

            End If
        Else
            reset = False
        End If

        ' Only the app data group is checked: if its source or target is MySQL, port 3306 must
        ' answer within 12000 ms. Otherwise startup aborts with Nothing before any file is
        ' touched.
        If (DatenAppBestand = DatenbankArt.Mysql Or DatenAppNeu = DatenbankArt.Mysql) AndAlso Not IsPortOpen(Mysql.GetServername(), 3306, 12000) Then
            MsgBox("Der Port 3306 ist nicht für den Zugriff ins Internet frei gegeben. Bitte kontaktieren Sie Ihren Netzwerkadministrator!", vbCritical + vbOKOnly + vbDefaultButton1, "ProFlura")
            Return Nothing
        End If


        Dim isExcellInstalled As Boolean = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("Excel.Application") IsNot Nothing
        Microsoft.Win32.Registry.ClassesRoot.Close()

        ' An empty argument resets the connection string, so getPfad below yields the full
        ' database file path.
        Access.setConnectionString("")

        Dim DBFullpath As String = Access.getPfad

        ' Mandanten builds take the database file's folder with its trailing backslash. Other
        ' builds cut at the DataBase folder, so a path ending in \DataBase\ plus the file name
        ' leaves the part before DataBase.
        If IstMandantenVersion Then
            Dim pos As Integer = DBFullpath.LastIndexOf("\")
            DatenPfad = DBFullpath.Substring(0, pos + 1)
        Else
            Dim pos As Integer = DBFullpath.IndexOf("DataBase")
            DatenPfad = DBFullpath.Substring(0, pos)
        End If

        ' Tri-state: True or False says whether the source locations use that kind; Nothing below
        ' means it is used but the file or database is missing.
        Dim HasAccess As Boolean? = (DatenAppBestand = DatenbankArt.Access Or DatenRestBestand = DatenbankArt.Access)
        Dim HasMysql As Boolean? = (DatenAppBestand = DatenbankArt.Mysql Or DatenRestBestand = DatenbankArt.Mysql)

        If HasAccess AndAlso Not System.IO.File.Exists(Access.getPfad) Then
            HasAccess = Nothing
        End If
        If HasMysql Then
            If Not Mysql.DatabaseExist() Then
                HasMysql = Nothing
            End If
        End If

        ' If a required source is missing, a normal start stops with a message. A support start
        ' may instead mark the location Unbekannt (No) or NeuNichtAngelegt (Yes) and continue.
        If ProgrammConfig.DatenBankStandort > 1 AndAlso (HasAccess Is Nothing OrElse HasMysql Is Nothing) Then
            If SupportConfiguration Is Nothing Then
                Print.Log("Die Datenbank wurde nicht gefunden oder die Verbindung zum Datenbankserver konnte nicht hergestelt werden.", Nothing)
                MsgBox("Die Datenbank wurde nicht gefunden oder die Verbindung zum Datenbankserver konnte nicht hergestelt werden." & vbNewLine & vbNewLine & "Bitte Programm neu starten!" & vbNewLine & vbNewLine & "Sollte der Fehler mehrfach auftreten, kontaktieren Sie uns.", vbCritical + vbOKOnly, "ProFlura")
                Return Nothing
            Else
                Select Case MsgBox("Neue Datenbank erstellen?" & vbNewLine & "JA = Leer Datenbank" & vbNewLine & "Nein = CotaData einlesen", vbQuestion + vbYesNoCancel, "ProFlura")
                    Case MsgBoxResult.Cancel
                        Return Nothing
                    Case MsgBoxResult.No
                        ProgrammConfig.DatenBankStandort = DatenBankStandorte.Unbekannt
                    Case MsgBoxResult.Yes
                        ProgrammConfig.DatenBankStandort = DatenBankStandorte.NeuNichtAngelegt
                End Select
            End If
        End If

        AccessALT = New Access(DatenbankArt.AccessAlt)
        AccessALT.setConnectionString("")

        ' Switches both source groups to the older database when each kind is False or Nothing, at
        ' least one is Nothing, and the older database exists. Example: Access configured but its
        ' file missing (Nothing), MySQL unused (False), older file present, so it is imported.
        If ((Not HasAccess OrElse HasAccess Is Nothing) AndAlso (Not HasMysql OrElse HasMysql Is Nothing) AndAlso Not (HasAccess.HasValue AndAlso HasMysql.HasValue) AndAlso AccessALT.DbExist()) OrElse reset Then
            altesAccess = True
            DatenAppBestand = DatenbankArt.AccessAlt
            DatenRestBestand = DatenbankArt.AccessAlt
        End If

        Dim v = $"Datenmodel -> Daten -> Init: altesAccess: {altesAccess}, DatenAppBestand: {DatenAppBestand}, DatenRestBestand: {DatenRestBestand}, DatenAppNeu: {DatenAppNeu}, DatenRestNeu: {DatenRestNeu}, IstMandantenVersion: {If(IstMandantenVersion, Mandanten.AktuellerMandant.BetriebsId, IstMandantenVersion)}, reset: {reset}, Programmversion {ProgammVersion}"
        v &= $", ProgrammConfig.DatenAppBestand: {CInt(ProgrammConfig.DatenAppBestand) + 1}, ProgrammConfig.DatenRestBestand: {CInt(ProgrammConfig.DatenRestBestand) + 1}, ProgrammConfig.DatenAppNeu: {CInt(ProgrammConfig.DatenAppNeu) + 1}, ProgrammConfig.DatenRestNeu: {CInt(ProgrammConfig.DatenRestNeu) + 1}"
        Print.Log(v, Nothing)

        If reset Then
            'Alte Datenbanken löschen
            Dim backupDBName As String = Access.getPfad.Replace("ProFlura.mdb", "CotaData.mdb")
            backupDBName = backupDBName.Substring(0, backupDBName.Length - 4) '.mdb WEG
            If System.IO.File.Exists(backupDBName & "_Importiert.mdb") Then
                System.IO.File.Move(backupDBName & "_Importiert.mdb", backupDBName & ".mdb")
            End If

            System.IO.File.Delete(Access.getPfad)
        End If


        ' Group 1 is the app data and group 2 the rest; the hasAccess and hasMysql checks below
        ' follow these source assignments.
        Tabellen.setDatenbankArtSync(1, DatenAppBestand)
        Tabellen.setDatenbankArtSync(2, DatenRestBestand)


        ' When the current Access file does not exist yet, the backup folder is prepared. An older
        ' database whose highest version is below 21 stops a non-Mandanten start with False.
        If Not Access.DbExist() Then
            System.IO.Directory.CreateDirectory(System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "FENNETO-Solutions", "ProFlura", "DataBase", "BackUp"))
            AccessALT = New Access(DatenbankArt.AccessAlt)
            AccessALT.setConnectionString("")

            If AccessALT.DbExist Then
                Dim versionTabelle As System.Data.DataTable = Query(New Query("SELECT Max(Version.VerID) AS Vers FROM Version;", DatenbankArt.AccessAlt, Nothing, False))
                If versionTabelle.Rows(0).Item("Vers") < 21 AndAlso Not IstMandantenVersion Then
                    closeAll()
                    Return False
                End If
            End If
        End If

        Access.setConnectionString("")

        If Tabellen.hasAccess Then Access.CreateDatabase()
        If Tabellen.hasAccess Then Access.Connect()
        If Tabellen.hasMysql Then Mysql.Connect(False, False)

        ' An automatic backup is written only when the data is not coming from the older database
        ' and Access is in use.
        If Not altesAccess AndAlso Tabellen.hasAccess Then
            DatenBankSichern.AutoBackupSchreiben()
        End If


        ' The lock state is read only when settings live on MySQL, the database already exists and
        ' no import runs. No internet or a lock ends Init with False after closing connections;
        ' any other state continues.
        If Tabellen.getDatenbankArt("settings") = DatenbankArt.Mysql AndAlso ProgrammConfig.DatenBankStandort <> DatenBankStandorte.NeuNichtAngelegt AndAlso Not altesAccess Then
            Dim tmp = readDatenbanksperre()
            If tmp = DatenbankSperreValues.keinInternet Then
                OnRaiseDatenEvent(DatenEventTyp.Fehler, "ERROR")
                closeAll()
                OnClose()
                Return False
            ElseIf tmp = DatenbankSperreValues.Gesperrt Then
                OnRaiseDatenEvent(DatenEventTyp.Ladefortschritt, "Gesperrt")
                OnSperren(True)

                OnSperren(True)

                closeAll()
                Return False
            End If
        End If

        ' The object is discarded at once, so only the work done by its constructor takes effect.
        If ProgrammConfig.DatenBankStandort <> DatenBankStandorte.NeuNichtAngelegt AndAlso ProgrammConfig.DatenBankStandort Then
            OnRaiseDatenEvent(DatenEventTyp.Ladefortschritt, "Datenbank vorbereiten")
            'Daten aktualisieren wenn das Programm auf eine saubere Datenbank aufsetzt (später 2. Schritt)
            Dim PS As New PreDatenUpdate
        End If

        Tabellen.Init()

        Dim Vork As String = ""
        If altesAccess Then
            Vork = "Alte Datenbank - "
        End If


        '### Lesen
        Dim myTimer = Now

        OnRaiseDatenEvent(DatenEventTyp.Ladefortschritt, $"{Vork}Grunddaten Teil 1")
        ' Set before loading so AktuellerBetrieb and ReadAktuelleSettings use the full path while
        ' the subsystems load.
        InitCompletet = True
        ' Fixed order: Grunddaten part 1, Betriebsmittel, Grunddaten part 2, Buchungen, Lagerung.
        ' Through AndAlso, the first failure skips every later Init.
        Dim erfolgreich As Boolean = Grunddaten.init(Me)
        ' Subscribes to the settings list only now, after Grunddaten has created it; without
        ' UserSettings it stays Nothing.
        _UserSettingsDatacollection = Grunddaten.UserSettings?.SettingsListe.DataCollection
        OnRaiseDatenEvent(DatenEventTyp.Ladefortschritt, $"{Vork}Betriebsmittel")
        erfolgreich = erfolgreich AndAlso Betriebsmittel.Init(Me)
        OnRaiseDatenEvent(DatenEventTyp.Ladefortschritt, $"{Vork}Grunddaten Teil 2")
        erfolgreich = erfolgreich AndAlso Grunddaten.init2(Me)
        OnRaiseDatenEvent(DatenEventTyp.Ladefortschritt, $"{Vork}Buchungen")
        erfolgreich = erfolgreich AndAlso Buchungen.Init(Me)
        OnRaiseDatenEvent(DatenEventTyp.Ladefortschritt, $"{Vork}Lagerung")
        erfolgreich = erfolgreich AndAlso Lagerung.Init(Me)

        ' A failed load raises the error and CloseError, but Init continues to the later steps.
        If Not erfolgreich Then
            OnRaiseDatenEvent(DatenEventTyp.Fehler, "ERROR")
            OnClose()
        End If

        If (altesAccess AndAlso Not AccessALT.DbExist()) OrElse ProgrammConfig.DatenBankStandort = DatenBankStandorte.NeuNichtAngelegt Then
            Dim LDB As New LeerDBFuellen
            LDB.Anlegen(ProgrammConfig.DatenBankStandort = DatenBankStandorte.NeuNichtAngelegt)
        End If

        Console.WriteLine("Alles lesen:          " & round((Now - myTimer).TotalMilliseconds / 1000, 1) & "s")
        If altesAccess Then
            If AccessALT.DbExist() Then
                AccessALT.Close()
                ' The older file is kept only under its imported name and deleted, so on the next
                ' start no older database exists and no second import runs.
                System.IO.File.Copy(AccessALT.getPfad, AccessALT.getPfad.Replace("CotaData", "CotaData_Importiert"))
                System.IO.File.Delete(AccessALT.getPfad)
            End If

            Dim LDBAlt As New LeerDBFuellen
            LDBAlt.KulturGruppen()

            OnRaiseDatenEvent(DatenEventTyp.Ladefortschritt, "Alle Daten in neue Datenbank transferieren")
            myTimer = Now

            ' Both groups start writing before either is awaited, so the two transfers run
            ' concurrently.
            Dim taskAlt = Tabellen.setDatenbankArt(1, DatenAppNeu, True)
            Dim taskAlt2 = Tabellen.setDatenbankArt(2, DatenRestNeu, True)
            Await taskAlt
            Await taskAlt2

            Print.Log("Datenmodel -> Init: Access Alt: Alles schreiben:          " & round((Now - myTimer).TotalMilliseconds / 1000, 1) & "s", Nothing)

            ' Cleared before the recursive Init so that pass loads from the new location instead
            ' of importing again.
            altesAccess = False
            AccessALT.Close()
            AccessALT = Nothing

            ' The subsystems and the table registry are rebuilt empty so the recursive Init
            ' reloads everything from the new storage.
            Tabellen.TabellenListe.Clear()
            Grunddaten = New GrundDaten.Grunddaten(Me)
            Betriebsmittel = New Betriebsmittel.Betriebsmittel
            Buchungen = New Buchen.Buchungen
            Lagerung = New Lagerung.Lagerung
            _AktuelleSettings = Nothing

            ' Source becomes the target, reversing the +1 mapping from the top of Init, so the
            ' next pass sees no difference.
            ProgrammConfig.DatenAppBestand = CInt(DatenAppNeu) - 1
            ProgrammConfig.DatenRestBestand = CInt(DatenRestNeu) - 1
            postHttp($"Configuration/PostDBStandort?Appdaten={CInt(ProgrammConfig.DatenAppNeu)}&Restdaten={CInt(ProgrammConfig.DatenRestNeu)}", "", True, Nothing)

            ' Blocks the calling thread for 500 ms before the next pass starts.
            System.Threading.Thread.Sleep(500)

            Dim PS As New PreDatenUpdate
            ' The inner result is not checked: this branch returns True whatever the recursive
            ' Init reports.
            Await Init(Nothing, 0)

            Print.Log("Datenmodel -> Init: Access Alt: fertig", Nothing)
            Return True
        ElseIf DatenAppBestand <> DatenAppNeu OrElse DatenRestBestand <> DatenRestNeu Then
            '###### Alles lesen und schreiben
            OnRaiseDatenEvent(DatenEventTyp.Ladefortschritt, "Alle Daten in neue Datenbank transferieren")
            Print.Log("Datenmodel -> Init: Umzug lesen fertig", Nothing)
            myTimer = Now

            ' Settings are written to the rest data target before the tables move.
            If AktuelleSettings?.parent IsNot Nothing Then
                AktuelleSettings.parent.writeAllToDatabase(DatenRestNeu)
            End If


            Dim taskAcc = Tabellen.setDatenbankArt(1, DatenAppNeu, True)
            Dim taskAcc2 = Tabellen.setDatenbankArt(2, DatenRestNeu, True)
            Await taskAcc
            Await taskAcc2

            Print.Log("Datenmodel -> Init: Umzug: Alles schreiben: " & round((Now - myTimer).TotalMilliseconds / 1000, 1) & "s", Nothing)

            ' Connections that neither target uses are closed before the reload.
            If Not DatenAppNeu = DatenbankArt.Access AndAlso Not DatenRestNeu = DatenbankArt.Access Then
                Access.Close()
            End If
            If Not DatenAppNeu = DatenbankArt.Mysql AndAlso Not DatenRestNeu = DatenbankArt.Mysql Then
                Mysql.Close()
            End If

            Tabellen.TabellenListe.Clear()
            Grunddaten = New GrundDaten.Grunddaten(Me)
            Betriebsmittel = New Betriebsmittel.Betriebsmittel
            Buchungen = New Buchen.Buchungen
            Lagerung = New Lagerung.Lagerung

            ProgrammConfig.DatenAppBestand = CInt(DatenAppNeu) - 1
            ProgrammConfig.DatenRestBestand = CInt(DatenRestNeu) - 1
            postHttp($"Configuration/PostDBStandort?Appdaten={CInt(ProgrammConfig.DatenAppNeu)}&Restdaten={CInt(ProgrammConfig.DatenRestNeu)}", "", True, Nothing)

            Await Init(Nothing, 0)

            Print.Log("Datenmodel -> Init: Umzug fertig", Nothing)
            Return True
        Else
            ' No move: each table's update query runs with its ", <Version column> = NOW()" part
            ' removed, so version timestamps stay unchanged. The column name comes per database
            ' kind from getSpaltenname.
            Dim LL As New List(Of Query)
            For Each tabellenname As String In Tabellen.TabellenListe.Keys
                If Tabellen.TabellenListe(tabellenname).Tabelle Is Nothing Then Continue For
                Dim Q = Tabellen.TabellenListe(tabellenname).UpdateQuery
                Q.Abfrage = Q.Abfrage.Replace($", {Datenbank.Query.getSpaltenname(Tabellen.TabellenListe(tabellenname).Tabelle.DatenbankArt, "Version")} = NOW()", "")
                LL.Add(Q)
            Next
            Query(LL, True)

        End If

        If LogErweitert Then Print.LogLokal("Datenmodell -> Daten -> Settings speichern")
        ' Saving is skipped for profiles without a parent, such as the temporary profile of a
        ' Mandanten build before Init.
        If AktuelleSettings IsNot Nothing AndAlso AktuelleSettings.parent IsNot Nothing Then
            AktuelleSettings.Speichern(True, True, Nothing)
        End If

        If LogErweitert Then Print.LogLokal("Datenmodell -> Daten -> Datenbank Update")

        OnRaiseDatenEvent(DatenEventTyp.Ladefortschritt, "Datenbank anpassen")

        ' Held in the WithEvents field only while PrüfeDatenbank runs, so its Progress and
        ' CallExtern events are forwarded; clearing the field unhooks them.
        DataUpdate = New PostDatenUpdate
        DataUpdate.PrüfeDatenbank(Me)
        DataUpdate = Nothing

        OnRaiseDatenEvent(DatenEventTyp.LadenKomplett, "Alles geladen")

        If LogErweitert Then Print.LogLokal("Datenmodell -> Daten -> Updater starten")

        ' The final location is reported to the server only when it was Unbekannt or
        ' NeuNichtAngelegt.
        If ProgrammConfig.DatenBankStandort = DatenBankStandorte.Unbekannt OrElse ProgrammConfig.DatenBankStandort = DatenBankStandorte.NeuNichtAngelegt Then
            postHttp($"Configuration/PostDBStandort?Appdaten={CInt(ProgrammConfig.DatenAppNeu)}&Restdaten={CInt(ProgrammConfig.DatenRestNeu)}", "", True, Nothing)
        End If
        ' Starts the Updater and clears ZentralStop, which lets later UI activity restart the
        ' inactivity timer.
        DiensteStarten()

        Print.LogLokal("Datenmodel -> Init: fertig")
        Return True
    End Function
#Region "Mandanten"

    Public Property IstMandantenVersion As Boolean

    Public Property LoginDaten As New LoginData


    Private _Mandanten As MandatenClient

    Public Property Mandanten As MandatenClient
        Get
            Return _Mandanten
        End Get
        Set(ByVal value As MandatenClient)
            _Mandanten = value
        End Set
    End Property

    ''' <summary>
    ''' Only the first call builds the Mandanten client and loads its list; later calls do nothing,
    ''' even with another connection string.
    ''' </summary>
    Public Sub InitMandant(ConStr As String)
        If Mandanten Is Nothing Then
            Mandanten = New MandatenClient(Me, BetriebsId, ConStr)
            Mandanten.MandantenListeLaden()
        End If

    End Sub


    Friend MandantIgnoriertSupport As Boolean = False

    ''' <summary>
    ''' Bindings on InitCompletet are notified before the MandantGeladen handlers run.
    ''' </summary>
    Sub OnMandantGeladen()
        'wurde alles Geladen?
        OnPropertyChanged("InitCompletet")
        RaiseEvent MandantGeladen()

    End Sub


    ''' <summary>
    ''' Replaces ProgrammConfig with the Mandant's configuration and sets MandantIgnoriertSupport.
    ''' </summary>
    Sub OnConfigMandantLesen(Config As ProFluraConfiguration)
        OnPropertyChanged("BetriebsId")
        MandantIgnoriertSupport = True
        ProgrammConfig = Config
        OnPropertyChanged("ProgrammConfig")

    End Sub

    Sub OnMandantWechel()
        RaiseEvent MandantWechsel()
    End Sub

    ''' <summary>
    ''' Handlers run first, so a profile they set up is found by the reload.
    ''' </summary>
    Sub OnPrfofilAbfrage()
        RaiseEvent SettingsAbfragen()
        ReloadSettings()
    End Sub

#End Region

    Public Sub OnDatenFehler(ByVal o As Object)
        RaiseEvent Datenfehler(o)
    End Sub

    Public Sub OnRaiseError(ex As Exception, Aufrufhierachie As String, Relefanz As Integer)
        RaiseEvent RaisError(ex, Aufrufhierachie, Relefanz)
    End Sub

    Public Sub OnRestart()
        RaiseEvent Restart()
    End Sub

    Public Sub OnSperren(sperre As Boolean)
        RaiseEvent OberflaecheSperren(sperre)
    End Sub

    Public Sub OnClose()
        RaiseEvent CloseError()
    End Sub

    Public Property MenuPosition As MenuAnzeigePositionen = MenuAnzeigePositionen.Oben

    Public Property LogErweitert As Boolean

    Public Property LagerAktiv As Boolean = True

    Public Property ProgammVersion As String

    Public Property DatenVersion As Integer

    Public Property HatExcel As Boolean

    Public Enum MsgTyps
        LogLokal
        LogSever
        Fehler
    End Enum

    Public Sub OnPrint(ByVal Msg As String, Optional ByVal MsgTyp As MsgTyps = MsgTyps.LogLokal)

        Select Case MsgTyp
            Case MsgTyps.LogLokal
                Print.LogLokal(Msg)
            Case MsgTyps.LogSever
                Print.Log(Msg, Nothing)
            Case Else
                Print.Fehler(Msg)
        End Select

    End Sub

    ''' <summary>
    ''' IPv4 TCP only. It returns True if the connection completes within Timeout ms. A refused or
    ''' failed connection throws from EndConnect and yields False. A wait that runs out returns
    ''' False, though EndConnect first waits for the attempt to end.
    ''' </summary>
    Private Function IsPortOpen(Host As String, PortNumber As Integer, Timeout As Integer) As Boolean
        Dim socket_for_test = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        Try
            Dim asyncConnect As IAsyncResult = socket_for_test.BeginConnect(Host, PortNumber, Nothing, socket_for_test)
            Dim asyncWaitHandle As Boolean = asyncConnect.AsyncWaitHandle.WaitOne(Timeout, True)
            socket_for_test.EndConnect(asyncConnect)
            Return asyncWaitHandle
        Catch
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Stops the timer and drops it, so a later OnTimerStart always builds a new one.
    ''' </summary>
    Public Sub OnTimerStop()
        If LangZeitTimer IsNot Nothing Then
            LangZeitTimer.Stop()
            LangZeitTimer = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Startet den 15-Minuten-Timer der Inaktivität neu
    ''' </summary>
    Public Sub OnTimerStart()
        ' Stopping first keeps at most one timer running.
        OnTimerStop()
        LangZeitTimer = New System.Windows.Threading.DispatcherTimer With {.Interval = TimeSpan.FromMinutes(15)}
        LangZeitTimer.Start()
    End Sub

    ''' <summary>
    ''' TimerEvent fires only if UI activity happened since the previous tick. Example: last UI at
    ''' 10:05, previous tick at 10:00, so it fires at 10:15; with no activity after 10:15, the 10:30
    ''' tick stays silent.
    ''' </summary>
    Private Sub LangZeitTimer_Tick(sender As Object, e As EventArgs) Handles LangZeitTimer.Tick
        If LogErweitert Then OnPrint("Datenmodel -> Daten ->  LangZeitTimer_Tick", MsgTyps.LogLokal)

        If LastUIAktivity > LastTimerAktivity Then
            OnTimerEvent()
        End If
        LastTimerAktivity = Now
    End Sub

    Private LastUIAktivity As Date
    Private LastTimerAktivity As Date

    Friend AfterInitQuerys As New List(Of Query)

    Public Property KupferGehalte As New KupferGehalte

    Public Property PSServerDaten As PSServerdaten

    Private _BetriebGeladen As Boolean
    ''' <summary>
    ''' Loading a Betrieb starts the inactivity timer and unloading stops it.
    ''' </summary>
    Public Property BetriebGeladen As Boolean
        Get
            Return _BetriebGeladen
        End Get
        Set(ByVal value As Boolean)
            _BetriebGeladen = value
            If value Then
                OnTimerStart()
            Else
                OnTimerStop()
            End If
        End Set
    End Property

    ''' <summary>
    ''' If the previous UI activity lies 899 or more seconds before the last tick, TimerEvent fires
    ''' at once. Example: UI at 10:00:00 and tick at 10:15:00 fire, since 10:14:59 is before
    ''' 10:15:00. The timer then restarts only when a Betrieb is loaded and the services run.
    ''' </summary>
    Public Sub OnLastUIAktivity()
        If DateAdd(DateInterval.Second, 60 * 15 - 1, LastUIAktivity) < LastTimerAktivity Then
            OnTimerEvent()
        End If
        OnTimerStop()
        If BetriebGeladen AndAlso Not ZentralStop Then
            OnTimerStart()
        End If
        LastUIAktivity = Now
    End Sub

    Public Event WelvaviaPSDaten()

    Public Sub OnWelvaviaPSDaten()
        RaiseEvent WelvaviaPSDaten()
    End Sub

    Public Sub OnClientUmzug(value As Boolean, wert As Integer)
        RaiseEvent ClientUmzug(value, wert)
    End Sub

    Public Property AutoLogin As Boolean

    ''' <summary>
    ''' Starts True so UI activity cannot restart the timer before DiensteStarten has run.
    ''' </summary>
    Private ZentralStop As Boolean = True

    Private Sub OnTimerEvent()
        If LogErweitert Then OnPrint("Datenmodel -> Daten ->  OnTimerEvent", MsgTyps.LogLokal)

        RaiseEvent TimerEvent()
    End Sub

    Public Sub DiensteStarten()
        Updater.start(Me)
        ZentralStop = False
    End Sub

    ''' <summary>
    ''' Also stops the inactivity timer and blocks its restart by UI activity until DiensteStarten.
    ''' </summary>
    Public Sub DiensteStoppen()
        Updater.Stoppen()
        ZentralStop = True
        OnTimerStop()
    End Sub

    Public Event Progress(value As ProgressInfo)
    Public Event CallExtern(value As ExternCall)

    Private Sub DataUpdate_Progress(value As ProgressInfo) Handles DataUpdate.Progress
        RaiseEvent Progress(value)
    End Sub

    ''' <summary>
    ''' Every external call except DatenZentralAblageCheck first raises a Pflanzenschutz data event,
    ''' and then all are forwarded unchanged.
    ''' </summary>
    Private Sub DataUpdate_CallExtern(value As ExternCall) Handles DataUpdate.CallExtern
        If value <> ExternCall.DatenZentralAblageCheck Then
            OnRaiseDatenEvent(DatenEventTyp.Pflanzenschutz, "Pflanzenschutzdaten aktualisieren")
        End If
        RaiseEvent CallExtern(value)
    End Sub
End Class
