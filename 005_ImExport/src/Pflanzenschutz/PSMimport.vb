' Lets the user pick a plant protection product from the server catalogue and copies it into the
' local data model, together with its reference product, uses, crop assignments, active
' ingredients and conditions. ShowImport loads the catalogue view and opens the dialog. Typing
' filters PSMView through PSMFilter. Choosing a trade name in HandelsName gathers the same-name
' entries and either offers them in GruppenListe or sets AktuellesMittel directly. Setting
' AktuellesMittel starts MittelEinpflegen, which builds unsaved objects marked Insert; OnImport
' saves them, and OnNachpflegen adds server rows still missing locally, with the dictionaries
' Indikationen and Wirkstoffe linking child rows to their parents across these steps.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Threading
Imports Datenmodel
Imports Datenmodel.Betriebsmittel.PSAuflagenZuordnungen
Imports ImExport.Pflanzenschutz

Namespace Pflanzenschutz
Public Class PSMimport
    Inherits ViewModelMaster
    ''' <summary>
    ''' Decides which catalogue entries PSMView shows. Filter is assigned as the view's predicate,
    ''' so it reads Modus, PSMittel and Suchtext each time it is evaluated.
    ''' </summary>
    Private Class PSMFilter
        Public Modus As PSMSuchModi
        ''' <summary>
        ''' When True, entries with Wirkbereichswert 1024 or 4096 are left out; when False, only
        ''' those pass. PSFilter keeps the default True.
        ''' </summary>
        Public PSMittel As Boolean = True
        ''' <summary>
        ''' Expected in lower case; the PSName setter lowers the text before storing it here.
        ''' </summary>
        Public Suchtext As String = ""
        ''' <summary>
        ''' Passes an item only if it is a PSMittelServer whose manufacturer lacks the "[HIST]"
        ''' marker, lies on the chosen side of the Wirkbereichswert split, has an end status that
        ''' matches the search mode, and has a lower-cased name containing Suchtext. Example: with
        ''' Modus Aktuell, an entry whose PSMEndeStatus has a value is rejected even when its name
        ''' matches. Name must not be Nothing for entries that reach the text check.
        ''' </summary>
        Public Function Filter(item As Object) As Boolean
            Dim PSM = TryCast(item, PSMittelServer)
            Dim insert As Boolean = False
            If PSM IsNot Nothing Then
                If PSM.Hersteller IsNot Nothing AndAlso PSM.Hersteller.Contains("[HIST]") Then
                    Return False
                End If
                If PSMittel = False Then
                    If PSM.Wirkbereichswert = 1024 OrElse PSM.Wirkbereichswert = 4096 Then
                        If Modus = PSMSuchModi.Aktuell Then
                            insert = Not PSM.PSMEndeStatus.HasValue
                        Else
                            insert = PSM.PSMEndeStatus.HasValue
                        End If
                    End If
                Else
                    ' Entries with either of these values fall through with insert still False and
                    ' are rejected in this mode.
                    If PSM.Wirkbereichswert = 1024 OrElse PSM.Wirkbereichswert = 4096 Then
                    Else
                        If Modus = PSMSuchModi.Aktuell Then
                            insert = Not PSM.PSMEndeStatus.HasValue
                        Else
                            insert = PSM.PSMEndeStatus.HasValue
                        End If
                    End If
                End If
                If insert Then
                    Return PSM.Name.ToLower().Contains(Suchtext)
                End If
            End If
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Built over ServerMittelListe by DatenLaden. It must exist before PSName or SuchModus is set,
    ''' because both setters call FilterPSM.
    ''' </summary>
    Public Property PSMView As ListCollectionView
    Private _PSName As String
    ''' <summary>
    ''' Search text entered by the user; setting it updates the filter text and refilters PSMView at
    ''' once.
    ''' </summary>
    Public Property PSName As String
        Get
            Return _PSName
        End Get
        Set(value As String)
            _PSName = value
            PSFilter.Suchtext = _PSName.ToLower
            FilterPSM()
        End Set
    End Property
    ''' <summary>
    ''' Reads the data stand of the loaded server data; assigned values are discarded.
    ''' </summary>
    Public Property DatenStand As Date
        Get
            Return DModell.PSServerDaten.DatenStand
        End Get
        Set(value As Date)
        End Set
    End Property

    Private _SuchModus As PSMSuchModi
    Private PSFilter As New PSMFilter
    ''' <summary>
    ''' Switches between approved and archived products: it sets the filter mode, exchanges
    ''' SuchmittelListe for the matching list from PSServerDaten, and refilters PSMView.
    ''' </summary>
    Public Property SuchModus() As PSMSuchModi
        Get
            Return _SuchModus
        End Get
        Set(value As PSMSuchModi)
            _SuchModus = value
            PSFilter.Modus = _SuchModus
            If _SuchModus = PSMSuchModi.Aktuell Then
                SuchmittelListe = DModell.PSServerDaten.ZugelassenePSMListe
            Else
                SuchmittelListe = DModell.PSServerDaten.PSMArchivListe
            End If
            FilterPSM()
            OnPropertyChanged("SuchModus")
            OnPropertyChanged("SuchmittelListe")
        End Set
    End Property


    Private _HandelsName As String
    ''' <summary>
    ''' Selecting a trade name resets the previous selection, the browser and the import state. It
    ''' then collects every server entry with exactly this name whose end status fits the search
    ''' mode. Entries with a number of ten or more characters are dropped when their manufacturer
    ''' carries "[HIST]"; shorter numbers are kept regardless of the marker.
    ''' </summary>
    Public Property HandelsName As String
        Get
            Return _HandelsName
        End Get
        Set(value As String)
            _HandelsName = value
            Me.GruppenListe.Clear()
            Me.ZeigeAuswahl = False
            Referenzmittel = Nothing
            AktuellesMittel = Nothing
            ZeigeReferenzMittelWahl = False
            Angelegt = False
            OnPSInfo(Nothing)
            Dim Namesgleiche As List(Of PSMittelServer)
            If _SuchModus = PSMSuchModi.Aktuell Then
                Namesgleiche = (From M As PSMittelServer In DModell.PSServerDaten.ServerMittelListe Where M.Name = _HandelsName AndAlso M.PSMEndeStatus Is Nothing AndAlso (M.Hersteller Is Nothing OrElse M.PSNummer.Length < 10 OrElse Not M.Hersteller.Contains("[HIST]")) Select M).ToList
            Else
                Namesgleiche = (From M As PSMittelServer In DModell.PSServerDaten.ServerMittelListe Where M.Name = _HandelsName AndAlso M.PSMEndeStatus IsNot Nothing AndAlso (M.Hersteller Is Nothing OrElse M.PSNummer.Length < 10 OrElse Not M.Hersteller.Contains("[HIST]")) Select M).ToList

            End If

            ' Numbers longer than nine characters are treated as parallel imports, whose reference
            ' has the first six characters followed by "-00". Example: a matching entry
            ' "ABCDEF-XYZ" looks up "ABCDEF-00", and only the first such lookup is kept. Any entry
            ' with a shorter number becomes the reference directly, and the last one wins.
            If Namesgleiche.Count > 0 Then
                Dim refvo As Boolean = False

                For Each ps In Namesgleiche
                    If ps.PSNummer.Length > 9 Then
                        If Referenzmittel Is Nothing Then
                            Referenzmittel = DModell.PSServerDaten.ServerMittelListe.FirstOrDefault(Function(p As PSMittelServer) p.PSNummer = ps.PSNummer.Substring(0, 6) & "-00")
                        End If
                    Else
                        refvo = True
                        Referenzmittel = ps
                    End If
                Next
                ' If no same-name entry was itself a reference, the reference found by lookup is
                ' appended so it can be chosen too. In the example above the list grows to two
                ' entries and the selection list is shown.
                If refvo = False AndAlso Referenzmittel IsNot Nothing Then
                    Namesgleiche.Add(Referenzmittel)
                End If

                ' Lists every server entry whose ReferenzMittel is the very same object as the
                ' chosen reference, ordered by name and number. The list stays empty when no
                ' reference was found.
                Me.Parallelimporte.Clear()
                For Each le In From PSMS As PSMittelServer In DModell.PSServerDaten.ServerMittelListe.Where(Function(PSMS) Referenzmittel IsNot Nothing AndAlso PSMS.ReferenzMittel Is Referenzmittel) Order By PSMS.Name, PSMS.PSNummer
                    Me.Parallelimporte.Add(le)
                Next
                ' With several candidates the user picks one from GruppenListe. With exactly one,
                ' assigning AktuellesMittel starts loading it at once. With none, nothing is
                ' selected.
                If Namesgleiche.Count > 1 Then
                    For Each le In Namesgleiche
                        Me.GruppenListe.Add(le)
                        ZeigeAuswahl = True
                    Next
                Else
                    Me.AktuellesMittel = Namesgleiche(0)
                End If
            End If
            OnPropertyChanged("ZeigeAuswahl")
            OnPropertyChanged("Referenzmittel")
            OnPropertyChanged("HatParallelimorte")
            OnPropertyChanged("ZeigeReferenzMittel")
            OnPropertyChanged("Angelegt")
            ' Import stays disabled until MittelEinpflegen has loaded new server data.
            EinpfegenIsEnabled = False
        End Set
    End Property


    ''' <summary>
    ''' GruppenView wraps GruppenListe once, so later Clear and Add calls on the list show up in the
    ''' view.
    ''' </summary>
    Public Sub New()

        GruppenView = New ListCollectionView(GruppenListe)

    End Sub
    Public Property Parallelimporte As New ObservableCollection(Of PSMittelServer)
    ''' <summary>
    ''' True when there are parallel imports and they number at least the group entries minus one.
    ''' Example: three group entries and three parallel imports give 3 &gt; 2, so True; one parallel
    ''' import gives 1 &gt; 2, so False.
    ''' </summary>
    Public ReadOnly Property HatParallelimorte As Boolean
        Get
            Return Parallelimporte.Count > 0 AndAlso Parallelimporte.Count > GruppenView.Count - 1
        End Get
    End Property
    Public Property ZeigeReferenzMittelWahl As Boolean
    Public Property ZeigeAuswahl As Boolean
    Public Property Referenzmittel As PSMittelServer
    ''' <summary>
    ''' Assigning the predicate makes the view re-evaluate all items, which is how changes to the
    ''' text and the mode take effect.
    ''' </summary>
    Private Sub FilterPSM()
        PSMView.Filter = AddressOf PSFilter.Filter
    End Sub
    Public Event HandEingabe()

    Sub OnHandeingabe()
        RaiseEvent HandEingabe()
    End Sub
    ''' <summary>
    ''' Order matters here: DatenLaden creates PSMView before the SuchModus setter filters it. Group
    ''' entries are sorted by number length first, so a nine-character reference number appears
    ''' before its longer parallel-import numbers. The dialog runs modally with this object as
    ''' DataContext, and its result is not used.
    ''' </summary>
    Public Sub ShowImport()
        DatenLaden()
        SuchModus = PSMSuchModi.Aktuell
        PSMView.SortDescriptions.Add(New SortDescription("Name", ListSortDirection.Ascending))
        PSMView.SortDescriptions.Add(New SortDescription("Land", ListSortDirection.Ascending))
        GruppenView.SortDescriptions.Add(New SortDescription("PSNummer.Length", ListSortDirection.Ascending))
        GruppenView.SortDescriptions.Add(New SortDescription("PSNummer", ListSortDirection.Ascending))
        Dim Auswahl As New fwpPSMimport
        Auswahl.DataContext = Me
        Auswahl.Owner = DModell.MainWindow
        If Auswahl.ShowDialog Then
        End If
    End Sub
    Private _AktuellesMittel As PSMittelServer


    ''' <summary>
    ''' A non-null value shows the wait indicator and starts loading in the background.
    ''' MittelEinpflegen passes itself to the dispatcher, so the real work and OnEinpflegenFertig
    ''' run on the UI thread. The previous PSMittel is not cleared here.
    ''' </summary>
    Public Property AktuellesMittel As PSMittelServer
        Get
            Return _AktuellesMittel
        End Get
        Set(value As PSMittelServer)
            _AktuellesMittel = value
            OnPropertyChanged("AktuellesMittel")
            If value IsNot Nothing Then
                Me.ZeigeWarten = True
                OnPropertyChanged("ZeigeWarten")
                Task.Run(Sub() MittelEinpflegen(value))
            End If

        End Set
    End Property

    Public Property Angelegt As Boolean

    ''' <summary>
    ''' Called at the end of MittelEinpflegen to hide the wait indicator and refresh every binding
    ''' that depends on the loaded product.
    ''' </summary>
    Private Sub OnEinpflegenFertig()
        ZeigeWarten = False
        OnPropertyChanged("ZeigeWarten")
        OnPropertyChanged("PSMittel")
        OnPropertyChanged("ZeigeReferenzMittel")
        OnPropertyChanged("MittelVorhanden")
        OnPropertyChanged("AllowNachpfelgen")

    End Sub

    Public Property GruppenListe As New System.Collections.ObjectModel.ObservableCollection(Of PSMittelServer)
    Public Property GruppenView As ListCollectionView
    Public Property ZeigeWarten() As Boolean
    Public Property PSMittel As Betriebsmittel.PsMittel
    Private LastRefernzNummer As String = ""
    ''' <summary>
    ''' Indications created during the last load, keyed by Id. Crop assignment and condition rows
    ''' are linked to their indication through this map, and OnNachpflegen adds to it.
    ''' </summary>
    Private Indikationen As New Dictionary(Of Guid, Betriebsmittel.PsIndikation)
    ''' <summary>
    ''' Active ingredients for the last load, keyed by Id. Each holds either a newly created object
    ''' or the existing local one, so every content row refers to a single instance.
    ''' </summary>
    Private Wirkstoffe As New Dictionary(Of Guid, Datenmodel.GrundDaten.PSWirkstoffe.PSwirkstoff)
    Friend Querys As New List(Of Datenmodel.Datenbank.Query)

    Public Property ZeigeReferenzMittel As Boolean
    ''' <summary>
    ''' True once a product is loaded and nothing is pending import, either because it already
    ''' existed locally or because OnImport has finished.
    ''' </summary>
    Public ReadOnly Property MittelVorhanden As Boolean
        Get
            Return PSMittel IsNot Nothing AndAlso EinpfegenIsEnabled = False
        End Get
    End Property
    ''' <summary>
    ''' Set when the local product has fewer uses or ingredient contents than the server and the
    ''' support configuration is active; it enables OnNachpflegen.
    ''' </summary>
    Public Property AllowNachpfelgen As Boolean

    Private UpdatedList As New List(Of Guid)
    ''' <summary>
    ''' Last reference product built or found. It is kept across calls so that another parallel
    ''' import of the same reference reuses it instead of loading it again.
    ''' </summary>
    Private RefPSMittel As Betriebsmittel.PsMittel
    ''' <summary>
    ''' Resolves a server entry to a local PsMittel. An existing local element is reused and only
    ''' compared with the server counts. Otherwise the row is read from the server and wrapped in
    ''' new objects marked Insert, and the reference product gets its uses, crop assignments,
    ''' ingredient contents, ingredients and conditions attached. Called off the UI thread, it
    ''' re-invokes itself synchronously through the dispatcher with the same argument.
    ''' </summary>
    Friend Sub MittelEinpflegen(SuchMittel As PSMittelServer)
        Dim Dis As System.Windows.Threading.Dispatcher = DModell.Dispatcher
        ' With no dispatcher, as in calls through ListenMittelAnlgen outside the UI, the work runs
        ' on the calling thread.
        If Dis Is Nothing OrElse Dis.CheckAccess Then
            Dim NeueDaten As Boolean
            Dim ZeitMesse As Date = Now
            EinpfegenIsEnabled = False
            Me.AllowNachpfelgen = False
            If SuchMittel IsNot Nothing Then
                ' Local lookup by the server entry's Id; a hit means the product was imported
                ' before.
                PSMittel = TryCast(DModell.Betriebsmittel.Pflanzenschutzmittel.GetElement(SuchMittel.Id), Betriebsmittel.PsMittel)
                If PSMittel Is Nothing Then
                    Dim s = String.Format("SELECT * FROM PSMittel.psmittel WHERE Id ='{0}'", SuchMittel.Id)
                    Dim Dt = DModell.Query(New Datenmodel.Datenbank.Query(s, Datenmodel.Datenbank.DatenbankArt.Server))
                    If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
                        Dim ps As New Betriebsmittel.PsMittel(DModell.Betriebsmittel.Pflanzenschutzmittel)
                        ps = DModell.Betriebsmittel.Pflanzenschutzmittel.createFromDataRow(ps, Dt.Rows(0))
                        If Not IsDBNull(Dt.Rows(0)("Hersteller")) Then
                            ps.Hersteller = GetKontakt(Dt.Rows(0)("Hersteller"))
                        End If
                        ' Insert marks the object as new, so saving creates rows rather than
                        ' updating them.
                        If Not DModell.Betriebsmittel.Pflanzenschutzmittel.PSListe.ContainsKey(ps.Id) Then
                            ps.Insert = True
                        End If
                        PSMittel = ps
                        ' Copper content comes from the separate KupferGehalte table, keyed by
                        ' product Id.
                        If DModell.KupferGehalte.KupferMittel.ContainsKey(PSMittel.Id) Then
                            PSMittel.CuGehalt = DModell.KupferGehalte.KupferMittel(PSMittel.Id).Reinkupfer
                        End If
                        ' NeueDaten triggers the loading of child rows further down, and
                        ' EinpfegenIsEnabled lets the user import.
                        NeueDaten = True
                        EinpfegenIsEnabled = True
                    End If
                    ' A parallel import whose reference entry is missing from ServerMittelListe
                    ' becomes its own reference below. The reference is taken from the local data
                    ' first, then from RefPSMittel, then from the server. NeueDaten is cleared when
                    ' the reference already exists, so its uses and ingredients are not loaded
                    ' again.
                    Dim psmraf As PSMittelServer = If(SuchMittel.PSNummer.Length > 9, DModell.PSServerDaten.ServerMittelListe.Where(Function(p As PSMittelServer) p.PSNummer = SuchMittel.PSNummer.Substring(0, 6) & "-00").FirstOrDefault, Nothing)
                    If psmraf IsNot Nothing Then
                        Dim rf As Betriebsmittel.PsMittel = DModell.Betriebsmittel.Pflanzenschutzmittel.GetElement(psmraf.Id)

                        ' Reuses the reference built on an earlier call when the Id matches and
                        ' that reference is not yet in the local data.
                        If rf Is Nothing AndAlso RefPSMittel IsNot Nothing AndAlso RefPSMittel.Id = psmraf.Id Then
                            rf = RefPSMittel
                        End If
                        If rf Is Nothing Then
                            s = String.Format("SELECT * FROM PSMittel.psmittel WHERE Id ='{0}'", psmraf.Id)
                            Dt = DModell.Query(New Datenmodel.Datenbank.Query(s, Datenmodel.Datenbank.DatenbankArt.Server))
                            If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
                                Dim refmittel = DModell.Betriebsmittel.Pflanzenschutzmittel.createFromDataRow(New Betriebsmittel.PsMittel(DModell.Betriebsmittel.Pflanzenschutzmittel), Dt.Rows(0))
                                If Not IsDBNull(Dt.Rows(0)("Hersteller")) Then
                                    refmittel.Hersteller = GetKontakt(Dt.Rows(0)("Hersteller"))
                                End If
                                refmittel.Datenstand = DModell.PSServerDaten.DatenStand
                                ' The dosing and price units of a newly loaded reference are
                                ' copied to the parallel import.
                                Me.PSMittel.DosierEH = refmittel.DosierEH
                                Me.PSMittel.PreisEH = refmittel.PreisEH
                                If DModell.KupferGehalte.KupferMittel.ContainsKey(refmittel.Id) Then
                                    refmittel.CuGehalt = DModell.KupferGehalte.KupferMittel(refmittel.Id).Reinkupfer
                                End If
                                refmittel.Insert = True
                                RefPSMittel = refmittel
                            End If
                        Else
                            RefPSMittel = rf
                            NeueDaten = False
                        End If
                        Me.PSMittel.ReferenzMittel = RefPSMittel
                    Else
                        ' Without a reference entry the product refers to itself, so
                        ' ReferenzMittelId equals its own Id and ZeigeReferenzMittel ends up
                        ' False.
                        Me.PSMittel.ReferenzMittel = Me.PSMittel
                    End If
                Else
                    ' For a product already in the local data, the server row counts of uses and
                    ' ingredient contents are compared with the local lists. Only a shortfall,
                    ' together with the support configuration, offers the follow-up import.
                    Dim Dt2 = DModell.Query(New Datenmodel.Datenbank.Query(String.Format("SELECT count(*) as Anz FROM PSMittel.psindikation where PSmittel ='{0}'", PSMittel.Id), Datenmodel.Datenbank.DatenbankArt.Server), , True)
                    Dim ianz As Integer = 0
                    If Dt2 IsNot Nothing AndAlso Dt2.Rows.Count > 0 Then
                        ianz = Dt2.Rows(0)("Anz")

                    End If
                    Dt2 = DModell.Query(New Datenmodel.Datenbank.Query(String.Format("SELECT count(*) as Anz FROM PSMittel.pswirkstoffgehalte where PSMittel ='{0}'", PSMittel.Id), Datenmodel.Datenbank.DatenbankArt.Server), , True)
                    Dim wanz As Integer = 0
                    If Dt2 IsNot Nothing AndAlso Dt2.Rows.Count > 0 Then
                        wanz = Dt2.Rows(0)("Anz")
                    End If
                    If (Me.PSMittel.Indikationen.Count < ianz OrElse Me.PSMittel.WirkstoffListe.Count < wanz) AndAlso DModell.IstSupportConfig Then
                        Me.AllowNachpfelgen = True
                    End If
                End If
                ' All child rows are loaded for the reference product, not for the selected entry,
                ' and added to the reference's lists. A parallel import therefore shares the uses
                ' and ingredients of its reference.
                If NeueDaten Then
                    Indikationen.Clear()
                    Wirkstoffe.Clear()
                    Dim strCheck As String = ""
                    Dim SQlInWHERE As Boolean = False
                    Dim s = String.Format("SELECT * FROM PSMittel.psindikation WHERE PSMittel ='{0}'", PSMittel.ReferenzMittelId.ToString())
                    Dim dt3 = DModell.Query(New Datenmodel.Datenbank.Query(s, Datenmodel.Datenbank.DatenbankArt.Server))
                    If dt3 IsNot Nothing AndAlso dt3.Rows.Count > 0 Then
                        ' strCheck collects one Indikation='id' term per use, joined by OR and
                        ' closed with ")", so it can be reused in the conditions query below.
                        ' Example: uses a and b give "Indikation='a' OR Indikation='b')".
                        s = "SELECT * FROM PSMittel.kulturzo WHERE ("
                        For Each r In dt3.Rows
                            If SQlInWHERE Then
                                strCheck &= " OR "
                            End If
                            Dim IN0 As Betriebsmittel.PsIndikation = DModell.Betriebsmittel.PSIndikationen.createFromDataRow(New Betriebsmittel.PsIndikation(DModell.Betriebsmittel.PSIndikationen), r)
                            IN0.Insert = True
                            IN0.PSmittel = PSMittel.ReferenzMittel
                            Indikationen(IN0.Id) = IN0
                            PSMittel.ReferenzMittel.Indikationen.Add(IN0)
                            strCheck &= String.Format("Indikation='{0}'", r("Id"))
                            SQlInWHERE = True
                        Next
                        strCheck &= ")"
                    End If
                    Dim Dt = DModell.Query(New Datenmodel.Datenbank.Query(s & strCheck, Datenmodel.Datenbank.DatenbankArt.Server))
                    If Dt IsNot Nothing Then
                        For Each r In Dt.Rows
                            Dim kz As Datenmodel.KulturZuOrdnungen.KulturZuOrdnung = DModell.Betriebsmittel.KulturZuodrdnungen.createFromDataRow(New Datenmodel.KulturZuOrdnungen.KulturZuOrdnung(DModell.Betriebsmittel.KulturZuodrdnungen), r)
                            kz.Insert = True
                            ' Each crop assignment row names its use by Id, and the lookup relies
                            ' on that use having been loaded in the loop above.
                            kz.Indikation = Indikationen(Guid.Parse(r("Indikation")))
                            Indikationen(Guid.Parse(r("Indikation"))).KulturListe.Add(kz)
                        Next
                    End If
                    s = String.Format("SELECT * FROM PSMittel.pswirkstoffgehalte WHERE PSMittel ='{0}'", PSMittel.ReferenzMittelId.ToString())
                    Dt = DModell.Query(New Datenmodel.Datenbank.Query(s, Datenmodel.Datenbank.DatenbankArt.Server))
                    If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
                        SQlInWHERE = False
                        Dim sw = "SELECT * FROM PSMittel.pswirkstoffe WHERE ("
                        ' Builds a single OR query for all ingredients named in the content rows,
                        ' for example "( Id='x' OR Id='y')".
                        For Each prow In Dt.Rows()
                            If SQlInWHERE Then
                                sw &= " OR"
                            End If
                            Dim wid As Object = prow("Wirkstoff")
                            sw &= String.Format(" Id='{0}'", wid)
                            SQlInWHERE = True
                        Next
                        sw &= ")"
                        Dim dtwch = DModell.Query(New Datenmodel.Datenbank.Query(sw, Datenmodel.Datenbank.DatenbankArt.Server))
                        If dtwch IsNot Nothing Then
                            For Each r In dtwch.Rows
                                Dim Wirkstoff As New Datenmodel.GrundDaten.PSWirkstoffe.PSwirkstoff(DModell.Grunddaten.PSWirkstoffe)
                                Wirkstoff = DModell.Grunddaten.PSWirkstoffe.createFromDataRow(Wirkstoff, r)
                                ' Ingredients already in the local master data are reused from
                                ' there and not inserted again; only unknown ones are marked
                                ' Insert.
                                If Not DModell.Grunddaten.PSWirkstoffe.WirkstoffListe.ContainsKey(Wirkstoff.Id) Then
                                    Wirkstoff.Insert = True
                                    Wirkstoffe(Wirkstoff.Id) = Wirkstoff
                                Else
                                    Wirkstoffe(Wirkstoff.Id) = DModell.Grunddaten.PSWirkstoffe.GetElement(Wirkstoff.Id)
                                End If
                            Next
                        End If
                        For Each r In Dt.Rows
                            Dim wsg As Datenmodel.GrundDaten.PSWirkstoffGehalte.PSWirkstoffGehalt = DModell.Grunddaten.PSWirkstoffGehalte.createFromDataRow(New Datenmodel.GrundDaten.PSWirkstoffGehalte.PSWirkstoffGehalt(DModell.Grunddaten.PSWirkstoffGehalte), r)
                            wsg.Insert = True
                            wsg.Wirkstoff = Wirkstoffe(Guid.Parse(r("Wirkstoff")))
                            wsg.PSMittel = PSMittel.ReferenzMittel

                            PSMittel.ReferenzMittel.WirkstoffListe.Add(wsg)
                        Next

                        Dim aufcm As String = "SELECT * FROM PSMittel.psauflagenzuordnung WHERE (PSMittel='{0}' OR "
                        ' Conditions belong either to the product or to one of its uses. When uses
                        ' exist, the Indikation terms are renamed to PSIndikation and appended
                        ' after an OR, which closes the parenthesis opened in aufcm.
                        s = If(strCheck <> "", String.Concat(String.Format(aufcm, Me.PSMittel.ReferenzMittelId.ToString), strCheck.Replace("Indikation", "PSIndikation")), String.Format("SELECT * FROM PSMittel.psauflagenzuordnung WHERE (PSMittel='{0}')", Me.PSMittel.ReferenzMittelId.ToString))
                        Dt = DModell.Query(New Datenmodel.Datenbank.Query(s, Datenmodel.Datenbank.DatenbankArt.Server))
                        If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
                            For Each r In Dt.Rows
                                Dim pz = CType(DModell.Betriebsmittel.PSAuflagenZuordnungen.createElement(New Betriebsmittel.PSAuflagenZuordnungen.PSAuflagenZuordnung(DModell.Betriebsmittel.PSAuflagenZuordnungen), r), Betriebsmittel.PSAuflagenZuordnungen.PSAuflagenZuordnung)
                                pz.Insert = True
                                ' A row with PSmittel set belongs to the product; otherwise it is
                                ' linked to the use named in PSIndikation, if any. Every row is
                                ' added to the reference's Auflagen list either way.
                                If Not IsDBNull(r("PSmittel")) Then
                                    pz.PSMittel = PSMittel.ReferenzMittel
                                Else
                                    If Not IsDBNull(r("PSIndikation")) Then
                                        pz.PSIndikation = Indikationen(Guid.Parse(r("PSIndikation")))
                                    End If
                                End If
                                PSMittel.ReferenzMittel.Auflagen.Add(pz)
                            Next
                        End If
                    End If
                End If

            Else
                ' A null argument clears the current product.
                PSMittel = Nothing
            End If
            ' True only when the loaded product is a parallel import of another product; OnImport
            ' then saves the reference as well.
            ZeigeReferenzMittel = If(PSMittel Is Nothing, False, PSMittel.Id <> PSMittel.ReferenzMittelId)
            OnEinpflegenFertig()

        Else
            Dis.Invoke(New Action(Of PSMittelServer)(AddressOf MittelEinpflegen), SuchMittel)
        End If
    End Sub
    ''' <summary>
    ''' Adds to the local reference product only the server rows that are missing locally, checking
    ''' each against the global lists by Id. Their insert queries are collected and run together at
    ''' the end. Uses are compared only when the server holds more than the reference has.
    ''' </summary>
    Public Sub OnNachpflegen()
        Dim Nquerys As New List(Of Datenmodel.Datenbank.Query)
        Dim strCheck As String = ""
        Dim s = String.Format("SELECT * FROM PSMittel.psindikation WHERE PSMittel ='{0}'", PSMittel.ReferenzMittelId.ToString())
        Dim dt3 = DModell.Query(New Datenmodel.Datenbank.Query(s, Datenmodel.Datenbank.DatenbankArt.Server))
        Dim qtxt As String = ""
        If dt3 IsNot Nothing AndAlso dt3.Rows.Count > PSMittel.ReferenzMittel.Indikationen.Count Then
            qtxt = "SELECT * FROM PSMittel.kulturzo WHERE ("
            Dim SQlInWHERE As Boolean = False
            For Each r In dt3.Rows
                If Not DModell.Betriebsmittel.PSIndikationen.IndikationsListe.ContainsKey(Guid.Parse(r("Id"))) Then
                    If SQlInWHERE Then
                        strCheck &= " OR "
                    End If
                    Dim IN0 As Betriebsmittel.PsIndikation = DModell.Betriebsmittel.PSIndikationen.createFromDataRow(New Betriebsmittel.PsIndikation(DModell.Betriebsmittel.PSIndikationen), r)
                    IN0.Insert = True
                    IN0.PSmittel = PSMittel.ReferenzMittel
                    Indikationen(IN0.Id) = IN0
                    PSMittel.ReferenzMittel.Indikationen.Add(IN0)
                    Nquerys.Add(IN0.InsertQuery)


                    strCheck &= String.Format("Indikation='{0}'", r("Id"))
                    SQlInWHERE = True
                End If
            Next
            strCheck &= ")"
        End If
        ' Crop assignments are queried only when the use step built a query, that is, when the
        ' server held more uses.
        Dim Dt As DataTable = Nothing
        If qtxt <> "" Then
            Dt = DModell.Query(New Datenmodel.Datenbank.Query(qtxt & strCheck, Datenmodel.Datenbank.DatenbankArt.Server))
            If Dt IsNot Nothing Then
                For Each r As DataRow In Dt.Rows
                    If Not DModell.Betriebsmittel.KulturZuodrdnungen.ZuordnungsListe.ContainsKey(Guid.Parse(r("Id"))) Then
                        Dim kz As Datenmodel.KulturZuOrdnungen.KulturZuOrdnung = DModell.Betriebsmittel.KulturZuodrdnungen.createFromDataRow(New Datenmodel.KulturZuOrdnungen.KulturZuOrdnung(DModell.Betriebsmittel.KulturZuodrdnungen), r)
                        kz.Insert = True
                        kz.Indikation = Indikationen(Guid.Parse(r("Indikation")))
                        Indikationen(Guid.Parse(r("Indikation"))).KulturListe.Add(kz)
                        Nquerys.Add(kz.InsertQuery)
                    End If
                Next

            End If
        End If
        Dt = Nothing
        ' Ingredient contents are always compared. Unknown ingredients are inserted, and known
        ' ones are reused from the master data.
        s = String.Format("SELECT * FROM PSMittel.pswirkstoffgehalte WHERE PSMittel ='{0}'", PSMittel.ReferenzMittelId.ToString())
        Dt = DModell.Query(New Datenmodel.Datenbank.Query(s, Datenmodel.Datenbank.DatenbankArt.Server))
        If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
            Dim SQlInWHERE = False
            Dim sw = "SELECT * FROM PSMittel.pswirkstoffe WHERE ("
            For Each prow In Dt.Rows
                If SQlInWHERE Then
                    sw &= " OR"
                End If
                Dim wid As Object = prow("Wirkstoff")
                sw &= String.Format(" Id='{0}'", wid)
                SQlInWHERE = True
            Next
            sw &= ")"
            Dim dtwch = DModell.Query(New Datenmodel.Datenbank.Query(sw, Datenmodel.Datenbank.DatenbankArt.Server))
            If dtwch IsNot Nothing Then
                For Each r In dtwch.Rows
                    Dim Wirkstoff As New Datenmodel.GrundDaten.PSWirkstoffe.PSwirkstoff(DModell.Grunddaten.PSWirkstoffe)
                    Wirkstoff = DModell.Grunddaten.PSWirkstoffe.createFromDataRow(Wirkstoff, r)
                    If Not DModell.Grunddaten.PSWirkstoffe.WirkstoffListe.ContainsKey(Wirkstoff.Id) Then
                        Wirkstoff.Insert = True
                        Wirkstoffe(Wirkstoff.Id) = Wirkstoff
                        Nquerys.Add(Wirkstoff.InsertQuery)
                    Else
                        Wirkstoffe(Wirkstoff.Id) = DModell.Grunddaten.PSWirkstoffe.GetElement(Wirkstoff.Id)
                    End If
                Next
            End If
            For Each r In Dt.Rows
                If Not DModell.Grunddaten.PSWirkstoffGehalte.GehaltsListe.ContainsKey(Guid.Parse(r("id"))) Then
                    Dim wsg As Datenmodel.GrundDaten.PSWirkstoffGehalte.PSWirkstoffGehalt = DModell.Grunddaten.PSWirkstoffGehalte.createFromDataRow(New Datenmodel.GrundDaten.PSWirkstoffGehalte.PSWirkstoffGehalt(DModell.Grunddaten.PSWirkstoffGehalte), r)
                    wsg.Insert = True
                    wsg.Wirkstoff = Wirkstoffe(Guid.Parse(r("Wirkstoff")))
                    wsg.PSMittel = PSMittel.ReferenzMittel
                    PSMittel.ReferenzMittel.WirkstoffListe.Add(wsg)
                    Nquerys.Add(wsg.InsertQuery)
                End If
            Next
        End If
        Dt = Nothing


        ' Covers conditions for the product itself and, through strCheck, for the uses added in
        ' this call.
        s = String.Format("SELECT * FROM PSMittel.psauflagenzuordnung WHERE (PSMittel='{0}'", PSMittel.ReferenzMittelId.ToString())
        If strCheck <> "" Then
            s &= String.Format(" OR {0}", strCheck.Replace("Indikation", "PSIndikation"))
        Else
            s &= ")"
        End If
        Dt = DModell.Query(New Datenmodel.Datenbank.Query(s, Datenmodel.Datenbank.DatenbankArt.Server))
        If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
            For Each r In Dt.Rows
                If Not DModell.Betriebsmittel.PSAuflagenZuordnungen.AuflagenListe.ContainsKey(Guid.Parse(r("Id"))) Then
                    Dim pz = CType(DModell.Betriebsmittel.PSAuflagenZuordnungen.createElement(New Betriebsmittel.PSAuflagenZuordnungen.PSAuflagenZuordnung(DModell.Betriebsmittel.PSAuflagenZuordnungen), r), Betriebsmittel.PSAuflagenZuordnungen.PSAuflagenZuordnung)
                    pz.Insert = True
                    If Not IsDBNull(r("PSmittel")) Then
                        pz.PSMittel = PSMittel.ReferenzMittel
                    Else
                        If Not IsDBNull(r("PSIndikation")) Then
                            pz.PSIndikation = Indikationen(Guid.Parse(r("PSIndikation")))
                        End If
                    End If
                    PSMittel.ReferenzMittel.Auflagen.Add(pz)
                    Nquerys.Add(pz.InsertQuery)
                End If
            Next
        End If
        ' All collected inserts run in one call, after the in-memory objects have been linked.
        DModell.Query(Nquerys)
    End Sub
    ''' <summary>
    ''' Imports the product with the given number without the dialog. It loads the product through
    ''' MittelEinpflegen and saves it directly when the data is new. It returns True when a product
    ''' is present afterwards, whether new or already local, and False for an unknown number.
    ''' </summary>
    Friend Function ListenMittelAnlgen(PSMummer As String) As Boolean
        Dim PSMS = DModell.PSServerDaten.ServerMittelListe.Where(Function(PSM As PSMittelServer) PSM.PSNummer = PSMummer).FirstOrDefault
        If PSMS IsNot Nothing Then
            ' Cleared first so that a product left over from a previous call is not taken as the
            ' result.
            PSMittel = Nothing
            MittelEinpflegen(PSMS)
            If PSMittel IsNot Nothing Then
                If EinpfegenIsEnabled Then
                    PSMittel.Speichern()
                End If
                Return True
            Else
                Return False
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns the contact from the local master data, or builds an unsaved one from the server
    ''' row, and returns Nothing when neither has it. The id must be a valid Guid string.
    ''' </summary>
    Private Function GetKontakt(id As String) As Datenmodel.GrundDaten.Kontakte.Kontakt
        Dim ktk As Datenmodel.GrundDaten.Kontakte.Kontakt = DModell.Grunddaten.Kontakte.GetElement(Guid.Parse(id))
        If ktk Is Nothing Then
            Dim s = String.Format("SELECT * FROM PSMittel.kontakt WHERE Id ='{0}'", id)
            Dim dt3 = DModell.Query(New Datenmodel.Datenbank.Query(s, Datenmodel.Datenbank.DatenbankArt.Server))
            If dt3 IsNot Nothing AndAlso dt3.Rows.Count > 0 Then
                ktk = DModell.Grunddaten.Kontakte.createElement(New Datenmodel.GrundDaten.Kontakte.Kontakt(DModell.Grunddaten.Kontakte), dt3.Rows(0))
            End If
        End If
        Return ktk
    End Function
    Public Property EinpfegenIsEnabled As Boolean
        Get
            Return _EinpfegenIsEnabled
        End Get
        Set(value As Boolean)
            _EinpfegenIsEnabled = value
            OnPropertyChanged("EinpfegenIsEnabled")
        End Set
    End Property
    Private _EinpfegenIsEnabled As Boolean
    ''' <summary>
    ''' Saves the loaded product in a single batch. When it is a parallel import, the reference's
    ''' queries go into the batch before the product's own. Afterwards import is disabled and
    ''' Angelegt is set.
    ''' </summary>
    Friend Sub OnImport()
        Dim qs As New List(Of Datenmodel.Datenbank.Query)
        If Me.ZeigeReferenzMittel Then
            qs.AddRange(PSMittel.ReferenzMittel.Speichern(False, True))
        End If
        qs.AddRange(PSMittel.Speichern(False, True))
        DModell.Query(qs)
        EinpfegenIsEnabled = False
        Me.Angelegt = True
        OnPropertyChanged("Angelegt")
    End Sub

    ''' <summary>
    ''' Creates the server data on first use and a fresh view over its list, so sort descriptions
    ''' and filters of an earlier view are not carried over.
    ''' </summary>
    Friend Sub DatenLaden()
        If DModell.PSServerDaten Is Nothing Then
            DModell.PSServerDaten = New PSServerdaten
        End If
        PSMView = New ListCollectionView(DModell.PSServerDaten.ServerMittelListe)
    End Sub

    Public Property SuchmittelListe As List(Of String)
    Public Property WebOpen As Boolean
    ''' <summary>
    ''' Nothing closes the browser column. A number opens it and points URL at the product data
    ''' sheet when the number has nine characters, or at the page for that use otherwise, passing
    ''' the first nine characters as the product number. ZLNR must have at least nine characters.
    ''' BrowserColumn and WebOpen are re-announced in both cases.
    ''' </summary>
    Friend Sub OnPSInfo(ZLNR As String)
        If ZLNR Is Nothing Then
            If WebOpen Then
                WebOpen = False
            End If
        Else
            If WebOpen = False Then
                WebOpen = True
            End If

            Dim psmittelnummer As String = ZLNR.Substring(0, 9)
            If ZLNR.Length = 9 Then
                URL = New Uri(String.Format("https://psm-zulassung.bvl.bund.de/psm/jsp/DatenBlatt.jsp?kennr={0}", psmittelnummer))
            Else
                URL = New Uri(String.Format("https://psm-zulassung.bvl.bund.de/psm/jsp/BlattAnwendg.jsp?awg_id={0}&kennr={1}", ZLNR, psmittelnummer))
            End If
            OnPropertyChanged("URL")
        End If

        OnPropertyChanged("BrowserColumn")
        OnPropertyChanged("WebOpen")
    End Sub
    ''' <summary>
    ''' Width of the browser column: three star units while it is open, zero otherwise.
    ''' </summary>
    Public ReadOnly Property BrowserColumn As GridLength
        Get
            If WebOpen Then
                Return New GridLength(3, GridUnitType.Star)
            Else
                Return New GridLength(0)
            End If
        End Get
    End Property

    Public Property URL As Uri

End Class
End Namespace
