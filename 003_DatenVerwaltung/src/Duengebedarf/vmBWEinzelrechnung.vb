' Backs a modal dialog for one field's fertilizer-requirement query. Bound properties edit an N
' calculation request (NBedarf) and, where present, a P/K request (PKBedarf). Reference data
' (RefData) supplies the crop, previous-crop, district and fertilizer lists. NBedarf must be set
' before RefData, whose setter reads its crop code; ShowAbfrage then opens the window, and once
' the reference data reports it has loaded, the panel controls are built, names and the current
' crop are resolved, stored fertilizers are mirrored into DungListe and DatenOK turns true.
' Choosing a crop group through AktuelleGruppe sets visibility flags and view filters, and
' fertilizer edits keep NBedarf.Duenger and DungListe in step.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Controls
Imports System.Windows.Data
Imports Datenmodel.GrundDaten.Schlaege
Imports PortalClient.DüngeportalV3

Namespace Duengebedarf
Public Class vmBWEinzelrechnung
    Inherits ViewModellMaster
    Implements IDataErrorInfo
    ''' <summary>
    ''' Interne Objektliste mit Referenzdaten
    ''' </summary>
    Private WithEvents _RefData As ReferenzdatenBW
    ''' <summary>
    ''' Assigning reference data builds separate ListCollectionViews, so the main-crop list can be
    ''' filtered two ways (KulturView by group, GemKultView for vegetables) and previous crops a
    ''' third way. The AktuelleGruppe setter assigns filters to these views, so they are created
    ''' before a crop is picked.
    ''' </summary>
    Public Property RefData As ReferenzdatenBW
        Get
            Return _RefData
        End Get
        Set(value As ReferenzdatenBW)
            _RefData = value
            KulturView = New ListCollectionView(_RefData.HauptKulturListe)
            GemKultView = New ListCollectionView(_RefData.HauptKulturListe)
            VorFruchtView = New ListCollectionView(_RefData.VorKulturListe)
            ' With an empty crop list no crop or group is selected, so no filters are assigned
            ' here; sorting by Name is still added below.
            If _RefData.HauptKulturListe.Count > 0 Then
                AktuelleKultur = RefData.HauptKulturListe.FirstOrDefault(Function(K) K.Id = NBedarf.KulturCode)
                If AktuelleKultur IsNot Nothing Then
                    AktuelleGruppe = AktuelleKultur.Gruppe
                End If
            End If
            KulturView.SortDescriptions.Add(New SortDescription("Name", ListSortDirection.Ascending))
            GemKultView.SortDescriptions.Add(New SortDescription("Name", ListSortDirection.Ascending))
            VorFruchtView.SortDescriptions.Add(New SortDescription("Name", ListSortDirection.Ascending))
        End Set
    End Property
    ''' <summary>
    ''' Resolves a district number into display names through the reference key list; an unknown
    ''' number yields the markers "?" and "??".
    ''' </summary>
    Public Sub GemarkungEintragen(ID As Integer)
        Dim Gem = _RefData.Gemarkungen.FirstOrDefault(Function(G) G.Key = ID)
        If Gem Is Nothing Then
            GemarkungsName = "?"
            KreisName = "??"
        Else
            ' First throws if the entry lacks the property 'bezeichnung' or
            ' 'landratsamt_bezeichnung'.
            GemarkungsName = Gem.Eigenschaften.First(Function(K) K.Name = "bezeichnung").Value
            KreisName = Gem.Eigenschaften.First(Function(K) K.Name = "landratsamt_bezeichnung").Value
        End If
    End Sub
    Public Property GemarkungsName As String
    Public Property KreisName As String
    ''' <summary>
    ''' Objekt mit dem Berechnungsergebnis
    ''' </summary>
    Public Property BErg As BerechnungErgebnis
    ''' <summary>
    ''' Eine Liste mit einer eindeutigen ID pro Düngeroption, notfalls mit Bezeichnung
    ''' </summary>
    Public Property DungListe As New ObservableCollection(Of DungItem)
    ''' <summary>
    ''' Die aktuell gewählte Düngeroption
    ''' </summary>
    Public Property AktuellerDung As DungItem
    ''' <summary>
    ''' Working item edited in the fertilizer dialog through LokalDunger and LokalMenge; it reaches
    ''' the lists only when that dialog returns True.
    ''' </summary>
    Public Property LocalDung As DungItem
    ''' <summary>
    ''' Variable zur Vergabe von eindeutigen IDs für Düngeroptionen
    ''' </summary>
    Private DungID As Integer
    ''' <summary>
    ''' Update von DungListe und Übertragung nach NBedarf.Duenger
    ''' </summary>
    Private Sub AddDung(value As DuengerContainer)
        ' IDs count up from 1 and are not reused, so an edited entry gets a new ID; the counter
        ' also advances when the code is neither known nor eigg/eigm and no item gets listed.
        DungID += 1
        Dim item As New DungItem With {.ID = DungID, .Code = value.Code, .Menge = value.Menge, .NGehalt = value.Eigenanalyse}
        '... und nun um den Namen bemühen.
        Dim FoundDung = RefData.Dünger.FirstOrDefault(Function(D) D.Key = value.Code)
        ' Known codes take name and group from the reference entry's properties; codes missing
        ' from RefData.Dünger are listed only if they are eigg or eigm below.
        If FoundDung IsNot Nothing Then
            item.Name = FoundDung.Eigenschaften.First(Function(K) K.Name = "name").Value
            If item.Name = "Mineraldünger" Then
                item.Name = "Org. Handelsdünger"
            End If
            Dim IsOrg As String = FoundDung.Eigenschaften.First(Function(K) K.Name = "art").Value
            Dim EH As String
            ' The 'art' property picks group letter and unit: art 'Kompost' gives Gruppe K and
            ' 't/ha', while any unrecognised art falls to S with 'EH/ha'. Each branch sets EH, so
            ' the '/ha' suffix is always added.
            Select Case IsOrg
                Case "org.HD", "HD"
                    item.Gruppe = "H"c
                    EH = "dt"
                Case "Wirtschaftsdünger"
                    item.Gruppe = "W"c
                    EH = "t"
                Case "Kompost"
                    item.Gruppe = "K"c
                    EH = "t"
                Case Else
                    item.Gruppe = "S"c
                    EH = "EH"
            End Select
            If Not String.IsNullOrWhiteSpace(EH) Then
                item.EH = EH & "/ha"
            End If
            DungListe.Add(item)
        End If
        ' Computed manure codes set name, group and unit: code 'eigg' gives 'Berechnete Gülle',
        ' group W, 'm³/ha'.
        If value.Code = "eigg" Then
            item.Name = "Berechnete Gülle"
            item.Gruppe = "W"c
            item.EH = "m³/ha"
            DungListe.Add(item)
        ElseIf value.Code = "eigm" Then
            item.Name = "Berechneter Mist"
            item.Gruppe = "W"c
            item.EH = "t/ha"
            DungListe.Add(item)
        End If
    End Sub
    ''' <summary>
    ''' Das Request-Objekt für die N-Berechnung
    ''' </summary>
    Public Property NBedarf As NBerechnungWsRequest
    ''' <summary>
    ''' Das Request-Objekt für die P-Berechnung
    ''' </summary>
    Public Property PKBedarf As GnsBerechnungWsRequest

    Private _Schlag As Schlag
    ''' <summary>
    ''' Einrichten runs on every assignment and appends its entries each time. Category key F marks
    ''' grassland, G or H vegetables; for vegetables a NutzNummer above 0 sets HatGemüseVorkultur,
    ''' which writes NBedarf.AnbauGemueseInDiesemJahr. These flags are overwritten whenever
    ''' AktuelleGruppe is set later.
    ''' </summary>
    Public Property Schlag As Schlag
        Get
            Return _Schlag
        End Get
        Set(value As Schlag)
            Einrichten()
            _Schlag = value
            If _Schlag.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "F" Then
                IstGrünland = True
            ElseIf _Schlag.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "G" Or _Schlag.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "H" Then
                IstGemüse = True
                If _Schlag.NutzNummer > 0 Then
                    HatGemüseVorkultur = True
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Das Abfrage-Fenster
    ''' </summary>
    Dim fBWEinzel As fwpBedarfBWeinzel
    Public Function ShowAbfrage() As Boolean
        fBWEinzel = New fwpBedarfBWeinzel
        ' If the reference data is already loaded, the DatenGeladen handler runs now. Otherwise it
        ' runs when the data has loaded. fBWEinzel is created first because both event handlers
        ' use it.
        If RefData.DatenSindGeladen Then
            _RefData_DatenGeladen()
        End If
        fBWEinzel.DataContext = Me
        ' A WPF window closed without DialogResult returns False, so only an explicit True reports
        ' acceptance.
        Return fBWEinzel.ShowDialog().Value
    End Function
    ''' <summary>
    ''' Uses fBWEinzel, so it relies on ShowAbfrage having created the window before loading fails.
    ''' </summary>
    Private Sub _RefData_FehlerBeimLaden() Handles _RefData.FehlerBeimLaden
        fBWEinzel.ExternerAbbruch()
    End Sub
    ''' <summary>
    ''' Der passende Fall ist eingetreten. Jetzt die Bedarfsliste befüllen.
    ''' </summary>
    Private Sub _RefData_DatenGeladen() Handles _RefData.DatenGeladen
        ' Runs from ShowAbfrage or from the DatenGeladen event and needs fBWEinzel, Schlag and
        ' NBedarf. Order: panel controls, district name, fresh crop views, reselected crop and its
        ' group, then the stored fertilizers. DungListe is not cleared, so a second run appends
        ' the same entries again. bGeladen turns DatenOK true only at the end.
        ControlLaden()
        GemarkungEintragen(NBedarf.Gemarkungsnummer)
        ' These views replace those from the RefData setter and carry no SortDescriptions.
        KulturView = New System.Windows.Data.ListCollectionView(_RefData.HauptKulturListe)
        GemKultView = New System.Windows.Data.ListCollectionView(_RefData.HauptKulturListe)
        AktuelleKultur = RefData.HauptKulturListe.FirstOrDefault(Function(K) K.Id = NBedarf.KulturCode)
        If AktuelleKultur IsNot Nothing Then
            AktuelleGruppe = AktuelleKultur.Gruppe
        End If
        ' DungView lists every fertilizer until DungFilterValue assigns a filter.
        DungView = New ListCollectionView(_RefData.DüngerListe)
        For Each Dung In NBedarf.Duenger
            AddDung(Dung)
        Next
        bGeladen = True
        OnPropertyChanged("DatenOK")
    End Sub
    ''' <summary>
    ''' 0 means no choice made yet; 1 and 2 are the Ids of NMinHerkunftsListe (Referenzwert, eigene
    ''' Analyse).
    ''' </summary>
    Private _NminWert As Integer
    ''' <summary>
    ''' Nmin wird im ComboBox angezeigt, da die Grundeinstellung erst im Fenster feststeht.
    ''' </summary>
    Public Property NminWert As Integer
        Get
            ' Picks the default the first time it is read: a stored N0030 above 0 selects 2 and
            ' marks IstNminAnalyse, while a missing N0030 compares as Nothing, which If treats as
            ' False, selecting 1. IstNminAnalyse is set here without a change notification.
            If _NminWert = 0 Then
                'Die Voreinstellung vornehmen
                If NBedarf.N0030 > 0 Then
                    _NminWert = 2
                    IstNminAnalyse = True
                Else
                    _NminWert = 1
                End If
            End If
            Return _NminWert
        End Get
        Set(value As Integer)
            _NminWert = value
            ' Only the value 2 switches to the own-analysis input.
            IstNminAnalyse = value = 2
            OnPropertyChanged("IstNminAnalyse")
        End Set
    End Property
    ''' <summary>
    ''' Das Konstrukt erlaubt umgekehrte Abfolge der Initialprüfungen.
    ''' </summary>
    Public Property Beprobungsdatum As Date
        Get
            ' The getter returns the clock time of the stored offset value, so a Date written in
            ' the setter with the local offset reads back unchanged.
            Return PKBedarf.Beprobungsdatum.DateTime
        End Get
        Set(value As Date)
            PKBedarf.Beprobungsdatum = value
        End Set
    End Property
    ''' <summary>
    ''' Set only by the DatenGeladen handler; DatenOK mirrors it.
    ''' </summary>
    Dim bGeladen As Boolean
    Public ReadOnly Property DatenOK As Boolean
        Get
            Return bGeladen
        End Get
    End Property
    ''' <summary>
    ''' bMenge and bDung are set when the Item indexer validates LokalMenge and LokalDunger;
    ''' WDDatenOK is true only after both have passed, so a chosen code with an invalid amount keeps
    ''' it false.
    ''' </summary>
    Dim bMenge As Boolean
    Dim bDung As Boolean
    Public ReadOnly Property WDDatenOK As Boolean
        Get
            Return bMenge And bDung
        End Get
    End Property
    ''' <summary>
    ''' Neu True starts from an empty DungItem, otherwise from a Clone of AktuellerDung, which must
    ''' then be selected. Dialog changes reach the lists only if it returns True; False or Nothing
    ''' leaves NBedarf.Duenger and DungListe unchanged.
    ''' </summary>
    Public Sub OnEditDünger(Neu As Boolean)
        If Neu Then
            LocalDung = New DungItem
        Else
            LocalDung = AktuellerDung.Clone()
        End If
        Dim fDung As New fwpDungWaehlen
        fDung.DataContext = Me
        If fDung.ShowDialog() Then
            If Not Neu Then
                Dim Alt = AktuellerDung
                ' Editing replaces rather than changes: the first container equal in code, amount
                ' and N content is removed along with the old list item, then a new container and
                ' item are added. Only one container is removed even if several share these
                ' values.
                NBedarf.Duenger.Remove(NBedarf.Duenger.FirstOrDefault(Function(DÜ) DÜ.Code = Alt.Code AndAlso DÜ.Menge = Alt.Menge AndAlso Nullable.Equals(DÜ.Eigenanalyse, Alt.NGehalt)))
                DungListe.Remove(Alt)
            End If
            ' New containers always carry Mindestwirksamkeit 50; VorjahrDuengung set here is
            ' recomputed by DüngungBewerten right after.
            Dim NeuerDung As New DuengerContainer With {.Code = LocalDung.Code, .Eigenanalyse = LocalDung.NGehalt, .Menge = LocalDung.Menge, .Mindestwirksamkeit = 50}
            NBedarf.Duenger.Add(NeuerDung)
            NBedarf.VorjahrDuengung = True
            AddDung(NeuerDung)
            DüngungBewerten()
        End If
    End Sub
    ''' <summary>
    ''' LokalDunger and LokalMenge expose LocalDung to the dialog bindings and, by these names, to
    ''' validation in Item; they need LocalDung set by OnEditDünger.
    ''' </summary>
    Public Property LokalDunger As String
        Get
            Return LocalDung.Code
        End Get
        Set(value As String)
            LocalDung.Code = value
        End Set
    End Property
    Public Property LokalMenge As Double
        Get
            Return LocalDung.Menge
        End Get
        Set(value As Double)
            LocalDung.Menge = value
        End Set
    End Property
    ''' <summary>
    ''' After confirmation removes the selected entry from NBedarf.Duenger (matched by code, amount
    ''' and N content, as in OnEditDünger) and from DungListe, then recomputes the flags.
    ''' </summary>
    Public Sub OnRemoveDünger()
        If MsgBox("Soll diese Angaben gelöscht werden?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "ProFlura") = MsgBoxResult.Yes Then
            Dim Dung = AktuellerDung
            Dim Container As DuengerContainer = NBedarf.Duenger.FirstOrDefault(Function(DÜ) DÜ.Code = Dung.Code AndAlso DÜ.Menge = Dung.Menge AndAlso Nullable.Equals(DÜ.Eigenanalyse, Dung.NGehalt))
            NBedarf.Duenger.Remove(Container)
            DungListe.Remove(Dung)
            DüngungBewerten()
        End If
    End Sub
    ''' <summary>
    ''' Derives two request flags from the displayed entries: compost codes count toward
    ''' KompostGeduengt, all others toward VorjahrDuengung. With 'grko' plus one other entry both
    ''' become True; with only 'grko', KompostGeduengt is True and VorjahrDuengung False; an empty
    ''' list clears both.
    ''' </summary>
    Private Sub DüngungBewerten()
        Dim KompostAnzahl As Integer
        For Each Dung In DungListe
            Select Case Dung.Code
                Case "grko", "soko", "soko"
                    KompostAnzahl += 1
            End Select
        Next
        NBedarf.KompostGeduengt = KompostAnzahl > 0
        NBedarf.VorjahrDuengung = DungListe.Count - KompostAnzahl > 0
    End Sub
    ''' <summary>
    ''' Stores the own Nmin analysis and mirrors it into BErg.NMin, so BErg must be set. CType to
    ''' Integer? rounds to the nearest even integer (42.5 gives 42, 43.5 gives 44) and keeps Nothing
    ''' as Nothing.
    ''' </summary>
    Public Property N0030 As Double?
        Get
            Return NBedarf.N0030
        End Get
        Set(value As Double?)
            NBedarf.N0030 = value
            BErg.NMin = CType(value, Integer?)
        End Set
    End Property
    ''' <summary>
    ''' Works like N0030 for the reference value and writes the same BErg.NMin.
    ''' </summary>
    Public Property ReferenzWert As Double?
        Get
            Return NBedarf.Referenzwert
        End Get
        Set(value As Double?)
            NBedarf.Referenzwert = value
            BErg.NMin = CType(value, Integer?)
        End Set
    End Property
    Public Property IstNminAnalyse As Boolean
    ''' <summary>
    ''' Fills the pick lists; the Ids are the values switched on elsewhere: GruppenListe Ids are the
    ''' cases of AktuelleGruppe, BodenProbenartListe 0 makes IstAnalyse true, NMinHerkunftsListe 1
    ''' and 2 are NminWert values, and DungFilterListe Ids become DungFilter.Gruppe. The lists are
    ''' appended to, not cleared.
    ''' </summary>
    Public Sub Einrichten()
        BodenProbenartListe.Add(New ListElement With {.Id = 0, .Name = "Analysewerte"})
        BodenProbenartListe.Add(New ListElement With {.Id = 1, .Name = "Gehaltsklasse"})
        GruppenListe.Add(New ListElement With {.Id = "ACKERBAU", .Name = "Ackerbau"})
        GruppenListe.Add(New ListElement With {.Id = "GRUENLAND", .Name = "Grünland"})
        GruppenListe.Add(New ListElement With {.Id = "GEMUESE", .Name = "Gemüse / Kräuter"})
        GruppenListe.Add(New ListElement With {.Id = "OBST", .Name = "Obst"})
        GruppenListe.Add(New ListElement With {.Id = "REBEN", .Name = "Reben"})
        GruppenListe.Add(New ListElement With {.Id = "SONSTIGE", .Name = "Sonstige"})
        ListeBodenart.Add(New ListElement With {.Id = "LEICHT", .Name = "leicht"})
        ListeBodenart.Add(New ListElement With {.Id = "MITTEL", .Name = "mittel"})
        ListeBodenart.Add(New ListElement With {.Id = "SCHWER", .Name = "schwer"})
        ListeBodenart.Add(New ListElement With {.Id = "ANMOOR", .Name = "Anmoor"})
        ListeBodenart.Add(New ListElement With {.Id = "MOOR", .Name = "Moor"})
        ListeAckerzahl.Add(New ListElement With {.Id = "BIS_40", .Name = "bis 40"})
        ListeAckerzahl.Add(New ListElement With {.Id = "VON_40_BIS_60", .Name = "40 - 60"})
        ListeAckerzahl.Add(New ListElement With {.Id = "UEBER_60", .Name = "über 60"})
        ListeAckerzahl.Add(New ListElement With {.Id = "ANMOOR", .Name = "Anmoor"})
        ListeAckerzahl.Add(New ListElement With {.Id = "MOOR", .Name = "Moor"})
        NMinHerkunftsListe.Add(New ListElement With {.Id = 1, .Name = "Referenzwert"})
        NMinHerkunftsListe.Add(New ListElement With {.Id = 2, .Name = "eigene Analyse"})
        DungFilterListe.Add(New ListElement With {.Id = "Wirtschaftsdünger", .Name = "Wirtschaftsdünger"})
        DungFilterListe.Add(New ListElement With {.Id = "Kompost", .Name = "Kompost"})
        DungFilterListe.Add(New ListElement With {.Id = "org.HD", .Name = "organische Handelsdünger"})
    End Sub
    Public Property GruppenListe As New List(Of ListElement)
    Public Property BodenProbenartListe As New List(Of ListElement)
    Public Property ListeBodenart As New List(Of ListElement)
    Public Property ListeAckerzahl As New List(Of ListElement)
    Public Property DungFilterListe As New List(Of ListElement)
    Public Property NMinHerkunftsListe As New List(Of ListElement)
    ''' <summary>
    ''' Ertrag and VorKultur write into the N request and also into the P/K request when one is
    ''' present.
    ''' </summary>
    Public Property Ertrag As Double
        Get
            Return NBedarf.Ertragsdurchschnitt
        End Get
        Set(value As Double)
            NBedarf.Ertragsdurchschnitt = value
            If PKBedarf IsNot Nothing Then
                PKBedarf.Ertragsdurchschnitt = value
            End If
        End Set
    End Property

    Public Property VorKultur As String
        Get
            Return NBedarf.VorfruchtKulturCode
        End Get
        Set(value As String)
            NBedarf.VorfruchtKulturCode = value
            If PKBedarf IsNot Nothing Then
                PKBedarf.VorfruchtKulturCode = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Accepts only KulturElements of the given group that are not flagged NSVkultur; any other
    ''' object is rejected.
    ''' </summary>
    Private Class KulturenFilter
        Public Gruppe As String
        Public Function Filter(item As Object) As Boolean
            Dim Kultur = TryCast(item, KulturElement)
            Return Kultur IsNot Nothing AndAlso Kultur.Gruppe = Gruppe AndAlso Not Kultur.NSVkultur
        End Function
    End Class
    ''' <summary>
    ''' Rejects non-DüngerElements and entries with a blank Id; a blank Gruppe passes every
    ''' remaining entry, otherwise Gruppe must match exactly.
    ''' </summary>
    Private Class DuengerFilter
        Public Gruppe As String
        Public Function Filter(item As Object) As Boolean
            Dim Dung = TryCast(item, DüngerElement)
            If Dung Is Nothing Then
                Return False
            ElseIf String.IsNullOrWhiteSpace(Dung.Id) Then
                Return False
            ElseIf String.IsNullOrWhiteSpace(Gruppe) Then
                Return True
            Else
                Return Dung.Gruppe = Gruppe
            End If
        End Function
    End Class
    ''' <summary>
    ''' When IstGemüse is set, hides each previous crop whose Id appears among the items of GemView;
    ''' enumerating a ListCollectionView yields only items passing its filter, so these are the
    ''' vegetable main crops. Otherwise every item passes.
    ''' </summary>
    Private Class VorFruchtFilter
        Public Property IstGemüse As Boolean
        WriteOnly Property GemView As ListCollectionView
            Set(value As ListCollectionView)
                GemKult = value
            End Set
        End Property
        Dim GemKult As ListCollectionView
        Public Function Filter(item As Object) As Boolean
            Dim Elem = TryCast(item, ListElement)
            If IstGemüse Then
                For Each Kultur As KulturElement In GemKult
                    If Kultur.Id = Elem.Id Then
                        Return False
                    End If
                Next
            End If
            Return True
        End Function
    End Class
    ''' <summary>
    ''' GemKuFilter is fixed to the vegetable group and filters GemKultView; VorKuFilter filters
    ''' VorFruchtView against that view.
    ''' </summary>
    Dim GemKuFilter As New KulturenFilter With {.Gruppe = "GEMUESE"}
    Dim VorKuFilter As New VorFruchtFilter
    ''' <summary>
    ''' The default matches the first GruppenListe entry.
    ''' </summary>
    Private _AktuelleGruppe As String = "ACKERBAU"
    Public Property AktuelleGruppe As String
        Get
            Return _AktuelleGruppe
        End Get
        Set(value As String)
            ' Resets the visibility flags to defaults before the group applies its own;
            ' ZeigeVerfrüht is not reset, so for OBST it keeps its previous value. KulturView,
            ' VorFruchtView and, for GEMUESE, GemKultView must already exist.
            _AktuelleGruppe = value
            IstGemüse = False
            IstGrünland = False
            IstObst = False
            IstReben = False
            HatNmin = True
            HatVorfrucht = False
            HatZwischenfrucht = False
            HatBodeninfo = False
            HatReferenzertrag = True
            IstAcker = False
            VorKuFilter.IstGemüse = False
            'Die Sichtbarkeiten bestimmen
            Select Case _AktuelleGruppe
                Case "ACKERBAU"
                    IstAcker = True
                    HatVorfrucht = True
                    HatZwischenfrucht = True
                    HatBodeninfo = True
                    ZeigeVerfrüht = False
                Case "GRUENLAND"
                    IstGrünland = True
                    HatNmin = False
                    ZeigeVerfrüht = False
                Case "GEMUESE"
                    IstGemüse = True
                    HatZwischenfrucht = True
                    HatBodeninfo = True
                    ZeigeVerfrüht = True
                    HatVorfrucht = True
                    VorKuFilter.IstGemüse = True
                    ' GemKultView is filtered before it is handed to VorKuFilter, so the
                    ' previous-crop filter compares only against vegetable crops.
                    GemKultView.Filter = New Predicate(Of Object)(AddressOf GemKuFilter.Filter)
                    VorKuFilter.GemView = GemKultView
                Case "OBST"
                    IstObst = True
                    HatBodeninfo = True
                    HatReferenzertrag = False
                Case "SONSTIGE"
                    ZeigeVerfrüht = False
                Case "REBEN"
                    IstReben = True
                    ZeigeVerfrüht = False
            End Select
            ' Assigning a Filter predicate makes each view refresh, so the lists follow the new
            ' group even when the filter object is the same.
            KulturFilter.Gruppe = value
            KulturView.Filter = New Predicate(Of Object)(AddressOf KulturFilter.Filter)
            VorFruchtView.Filter = New Predicate(Of Object)(AddressOf VorKuFilter.Filter)
            ' The flags are plain auto-properties that raise nothing themselves, so each is
            ' announced here.
            OnPropertyChanged("IstGemüse")
            OnPropertyChanged("IstGrünland")
            OnPropertyChanged("IstObst")
            OnPropertyChanged("IstReben")
            OnPropertyChanged("HatNmin")
            OnPropertyChanged("HatVorfrucht")
            OnPropertyChanged("HatZwischenfrucht")
            OnPropertyChanged("HatBodeninfo")
            OnPropertyChanged("HatReferenzertrag")
            OnPropertyChanged("IstAcker")
            OnPropertyChanged("ZeigeVerfrüht")
        End Set
    End Property
    Public Property AktuelleKultur As KulturElement
        Get
            Return _AktuelleKultur
        End Get
        Set(value As KulturElement)
            ' Nothing is ignored, so the previous crop stays selected and NBedarf keeps its code.
            If value Is Nothing Then
                Exit Property
            End If
            If NBedarf IsNot Nothing Then
                NBedarf.KulturCode = value.Id
            End If
            _AktuelleKultur = value
            ' Outside the vegetable group the listed Ids set IstErdbeere, and only the second case
            ' shows ZeigeVerfrüht; inside it ZeigeVerfrüht stays as AktuelleGruppe set it.
            If AktuelleGruppe <> "GEMUESE" Then
                Select Case value.Id
                    Case 9051, 9053, "erdp", "erde"
                        ZeigeVerfrüht = False
                        IstErdbeere = True
                    Case 9052, "erdb"
                        ZeigeVerfrüht = True
                        IstErdbeere = True
                    Case Else
                        ZeigeVerfrüht = False
                        IstErdbeere = False
                End Select
            Else
                IstErdbeere = False
            End If
            OnPropertyChanged("IstErdbeere")
            OnPropertyChanged("ZeigeVerfrüht")
            ' Maps the crop's sampling depth to Nmin layers: 15 or 30 use that depth alone, 60
            ' gives 30 plus the layer to 60, and any other depth, such as 90, adds both deeper
            ' layers. ProbeTiefe 60 thus yields NTiefe 30, NBis60 True, NBis90 False.
            Select Case value.ProbeTiefe
                Case 15, 30
                    NTiefe = value.ProbeTiefe
                    NBis60 = False
                    NBis90 = False
                Case 60
                    NTiefe = 30
                    NBis60 = True
                    NBis90 = False
                Case Else
                    NTiefe = 30
                    NBis60 = True
                    NBis90 = True
            End Select
            OnPropertyChanged("NBis60")
            OnPropertyChanged("NBis90")
            OnPropertyChanged("NTiefe")
        End Set
    End Property
    Dim _AktuelleKultur As KulturElement
    '
    ' Der Parameter für die nächste Abfrage
    '------------------------------------------
    Public Property NTiefe As Integer = 30
    Public Property NBis60 As Boolean
    Public Property NBis90 As Boolean
    '
    ' Darstellungsobjekte zwecks Filterung
    '--------------------------------------
    Dim KulturFilter As New KulturenFilter
    Public Property KulturView As ListCollectionView
    Public Property GemKultView As ListCollectionView
    Public Property VorFruchtView As ListCollectionView
    '
    ' Steuerungsparameter für die Anzeige der Fenstersteuerelemente
    '---------------------------------------------------------------
    Private Sub ControlLaden()
        fBWEinzel.panCont.Children.Clear()
        Dim Ncont As New ucNBedarf
        Ncont.SetValue(DockPanel.DockProperty, Dock.Top)
        fBWEinzel.panCont.Children.Add(Ncont)
        If Schlag.BUwerte IsNot Nothing Then
            Dim Pcont As New ucPKBedarf
            fBWEinzel.panCont.Children.Add(Pcont)
        End If
    End Sub
    Public Property IstGrünland As Boolean
    Public Property IstGemüse As Boolean
    Public Property IstErdbeere As Boolean
    Public Property IstObst As Boolean
    Public Property IstReben As Boolean
    Public Property IstAcker As Object
    Public Property HatVorfrucht As Boolean
    Dim bNmin As Boolean
    Private _HatNmin As Boolean
    ''' <summary>
    ''' bNmin is kept as the inverse of HatNmin, so a group without Nmin (GRUENLAND) counts as valid
    ''' until ReferenzWert is validated.
    ''' </summary>
    Public Property HatNmin As Boolean
        Get
            Return _HatNmin
        End Get
        Set(value As Boolean)
            _HatNmin = value
            bNmin = Not _HatNmin
        End Set
    End Property
    Public Property HatBodeninfo As Boolean
    Public Property HatZwischenfrucht As Boolean
    Public Property HatReferenzertrag As Boolean
    Public Property ZeigeVerfrüht As Boolean
    Public Property GemüseShowMehrfach As Boolean
    Public Property GemüseDüngeView As ListCollectionView
    ''' <summary>
    ''' The getter reads NBedarf unguarded, so NBedarf must exist before bindings read it; the
    ''' setter skips the write without NBedarf but still notifies.
    ''' </summary>
    Public Property HatGemüseVorkultur As Boolean
        Get
            Return NBedarf.AnbauGemueseInDiesemJahr
        End Get
        Set(value As Boolean)
            If NBedarf IsNot Nothing Then
                NBedarf.AnbauGemueseInDiesemJahr = value
            End If
            OnPropertyChanged("HatGemüseVorkultur")
        End Set
    End Property
    Public Property AWKzeigen As Boolean
    ''' <summary>
    ''' Resolves the stored catch-crop code to its list element, or Nothing when none matches; the
    ''' setter expects a non-null element.
    ''' </summary>
    Public Property ZwischenFrucht As ListElement
        Get
            Return RefData.ZwichenfruchtListe.FirstOrDefault(Function(Z) Z.Id = NBedarf.ZwischenfruchtCode)
        End Get
        Set(value As ListElement)
            NBedarf.ZwischenfruchtCode = value.Id
        End Set
    End Property
    ''' <summary>
    ''' Formularsteuerung
    ''' </summary>
    Public Property Wasserschutzgebiet As String
        Get
            Return NBedarf.Wasserschutzgebiet
        End Get
        Set(value As String)
            NBedarf.Wasserschutzgebiet = value
            ' Parsed as (value = "NEIN") = False, so AWKzeigen is True for every value other than
            ' "NEIN", including Nothing.
            AWKzeigen = value = "NEIN" = False
            OnPropertyChanged("AWKzeigen")
        End Set
    End Property
    Private _BodenProbenart As Integer
    ''' <summary>
    ''' 0 (Analysewerte) shows the analysis inputs, 1 (Gehaltsklasse) hides them; IstAnalyse starts
    ''' True to match the default 0.
    ''' </summary>
    Public Property BodenProbenart As Integer
        Get
            Return _BodenProbenart
        End Get
        Set(value As Integer)
            _BodenProbenart = value
            IstAnalyse = value = 0
            OnPropertyChanged("IstAnalyse")
        End Set
    End Property
    Public Property IstAnalyse As Boolean = True
    ''' <summary>
    ''' Validation state of the two previous-crop checkboxes, used by Item to decide when to
    ''' revalidate the other one.
    ''' </summary>
    Dim bVorfruchtEin As Boolean
    Dim bVorfruchtAb As Boolean
    Public Property VorfruchtEingearbeitet As Boolean
        Get
            Return NBedarf.GemueseVorfruchtEingearbeitet
        End Get
        Set(value As Boolean)
            NBedarf.GemueseVorfruchtEingearbeitet = value
        End Set
    End Property
    Public Property VorfruchtAbgefahren As Boolean
        Get
            Return NBedarf.GemueseVorfruchtAbgefahren
        End Get
        Set(value As Boolean)
            NBedarf.GemueseVorfruchtAbgefahren = value
        End Set
    End Property
    ''' <summary>
    ''' Dieses Konstrukt erlaubt die indirekte Prüfung von Widersprüchen
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal columnName As String) As String Implements System.ComponentModel.IDataErrorInfo.Item
        Get
            ' WPF calls this indexer for each bound property it validates, and an empty result
            ' means valid. Besides returning the message it records results in bNmin, bDung,
            ' bMenge and the Vorfrucht flags, then announces DatenOK and WDDatenOK so dependent
            ' controls re-read them.
            Dim Fehler As String = ""
            Select Case columnName
                Case "ReferenzWert"
                    ' Without Nmin input the reference value is not checked and counts as valid.
                    If HatNmin Then
                        bNmin = Prüfen.WertCheck(ReferenzWert, Fehler, 0, True, False, Nothing, 0, False)
                    Else
                        bNmin = True
                    End If
                Case "LokalDunger"
                    bDung = Prüfen.WertCheck(LocalDung.Code, Fehler, 1, False, False, Nothing, 0, False)
                Case "LokalMenge"
                    bMenge = Prüfen.WertCheck(LocalDung.Menge, Fehler, 0, True, False, Nothing, 0, False)
                ' Both boxes checked is contradictory, so both must show the error. Notifying the
                ' other property makes WPF validate it too, but only when its stored state
                ' differs, which stops endless mutual triggering. E.g. Eingearbeitet valid and
                ' Abgefahren checked: bVorfruchtAb becomes False, Eingearbeitet is notified, its
                ' check sets bVorfruchtEin False and, with bVorfruchtAb already False, notifies
                ' nothing more.
                Case "VorfruchtAbgefahren"
                    If VorfruchtAbgefahren And VorfruchtEingearbeitet Then
                        bVorfruchtAb = False
                        Fehler = "Widersprüchliche Angaben zu ""Die Vorfrucht wurde komplett abgefahren"" und ""Die Vorfrucht wurde vor mehr als 4 Wochen eingearbeitet"""
                        If bVorfruchtEin Then
                            OnPropertyChanged("VorfruchtEingearbeitet")
                        End If
                    Else
                        bVorfruchtAb = True
                        If Not bVorfruchtEin Then
                            OnPropertyChanged("VorfruchtEingearbeitet")
                        End If
                    End If
                Case "VorfruchtEingearbeitet"
                    If VorfruchtAbgefahren And VorfruchtEingearbeitet Then
                        bVorfruchtEin = False
                        Fehler = "Widersprüchliche Angaben zu ""Die Vorfrucht wurde komplett abgefahren"" und ""Die Vorfrucht wurde vor mehr als 4 Wochen eingearbeitet"""
                        If bVorfruchtAb Then
                            OnPropertyChanged("VorfruchtAbgefahren")
                        End If
                    Else
                        bVorfruchtEin = True
                        If Not bVorfruchtAb Then
                            OnPropertyChanged("VorfruchtAbgefahren")
                        End If
                    End If
            End Select
            OnPropertyChanged("DatenOK")
            OnPropertyChanged("WDDatenOK")
            Return Fehler
        End Get
    End Property

    ''' <summary>
    ''' No object-level error; every message comes per property from Item.
    ''' </summary>
    Public ReadOnly Property [Error] As String Implements System.ComponentModel.IDataErrorInfo.Error
        Get
            Return ""
        End Get
    End Property
    ''' <summary>
    ''' Um die optionale Phosphatversorgung geht es hier.
    ''' </summary>
    Public Property OrganischerObstDüngerKey As String
        Get
            ' The P/K request's fertilizer is optional: reading returns Nothing without creating
            ' it, writing creates the container on first use. PKBedarf itself must exist.
            If PKBedarf.Duenger Is Nothing Then
                Return Nothing
            Else
                Return PKBedarf.Duenger.Code
            End If
        End Get
        Set(value As String)
            If PKBedarf.Duenger Is Nothing Then
                PKBedarf.Duenger = New PortalClient.DüngeportalV3.DuengerContainer
            End If
            PKBedarf.Duenger.Code = value
        End Set
    End Property
    Public Property OrganischerObstDüngerMenge As Double?
        Get
            If PKBedarf.Duenger Is Nothing Then
                Return Nothing
            Else
                Return PKBedarf.Duenger.Menge
            End If
        End Get
        Set(value As Double?)
            If PKBedarf.Duenger Is Nothing Then
                PKBedarf.Duenger = New PortalClient.DüngeportalV3.DuengerContainer
            End If
            ' A cleared amount (Nothing) leaves the stored amount unchanged, though the container
            ' is still created.
            If value.HasValue Then
                PKBedarf.Duenger.Menge = value.Value
            End If
        End Set
    End Property
    '
    ' Die Datenobjekte für die Düngerauswahl
    '-------------------------------------------------
    Dim _DungFilterValue As String
    Public Property DungFilterValue As String
        Get
            Return _DungFilterValue
        End Get
        Set(value As String)
            ' Needs DungView, which exists only after DatenGeladen; each assignment installs the
            ' predicate again so the view refreshes for the new group.
            _DungFilterValue = value
            DungFilter.Gruppe = value
            DungView.Filter = New Predicate(Of Object)(AddressOf DungFilter.Filter)
        End Set
    End Property
    Public Property DungView As ListCollectionView
    Dim DungFilter As New DuengerFilter
    Private _HatOrganischHerbst As Boolean
    Public Property HatOrganischHerbst As Boolean
        Get
            Return _HatOrganischHerbst
        End Get
        Set(value As Boolean)
            _HatOrganischHerbst = value
            OnPropertyChanged("HatOrganischHerbst")
        End Set
    End Property
End Class
End Namespace
