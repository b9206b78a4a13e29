' Builds the view model behind the nutrient-balance screen. It offers a list of selectable years
' and loads each chosen year's crops, animal checks and yearly values into the child view models
' it owns. It then sends everything to a BilanzRechner for calculation and reacts to that
' calculator's events. Setting AktuellesJahr drives all loading through JahrEinrichten. GetControl
' must run first, because it fills the year list and the coarse-fodder keys and sets the
' children's Parent. OnBilanzStart saves pending yearly values, awaits the calculation and writes
' back the current year's N and P shares.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Web
Imports System.Windows.Controls
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.JahresWerte
Imports Datenmodel.GrundDaten.Tierbestandsdaten
Imports Datenmodel.Stammdaten.StoffStromTypen
Imports ImExport.Bilanzen.Bilanzerstellung
Imports PortalClient
Imports PortalClient.DüngeportalV3


Namespace Bilanzen






''' <summary>
''' Bound as DataContext of ucBilanzErstellen, so the string names passed to OnPropertyChanged must
''' match the property names used in bindings.
''' </summary>
Public Class BilanzenVW
    Inherits ViewModelMaster


#Region "Subklassen"
    Public Sub New()
      

    End Sub
    ''' <summary>
    ''' Carries the edit kind and the selected year, so a handler can open the matching editor; see
    ''' OnWertEdit.
    ''' </summary>
    Public Event WertBearbeiten(value As EditTyp, Jahr As Integer)

    Public Property VJahre As New VmVorjahresDaten

    Public Property MDWerte As New VmMDwerte
    Public Property WasserWerte As New VmWasser
    Public Property StoffBasis As New VmStoffBasis
    Public Property Dauergruenland As New VmDauerGruenland
    Public Property RauFutter As New VmRaufutter

    Public Property Zuschlaege As New VmZuSchlaege

    ''' <summary>
    ''' Created by GetControl and later used by the PDF handler to set the browser sources, so that
    ''' handler depends on GetControl having run.
    ''' </summary>
    Private uBilanzen As ucBilanzErstellen

    Private _AktuellesJahr As VmBilanzjahr
    ''' <summary>
    ''' Every assignment reloads the whole screen through JahrEinrichten, even when the same year is
    ''' assigned again.
    ''' </summary>
    Public Property AktuellesJahr As VmBilanzjahr
        Get
            Return _AktuellesJahr
        End Get
        Set(value As VmBilanzjahr)
            _AktuellesJahr = value
            JahrEinrichten()

        End Set
    End Property

    Public Property JahresListe As New List(Of VmBilanzjahr)
    Public Property IstKalenderjahr As Boolean
    ''' <summary>
    ''' Builds the year list and sets up the child view models before picking the default year. That
    ''' assignment triggers JahrEinrichten, which reads GrobFutterKeyList and the children, so those
    ''' steps must come before it.
    ''' </summary>
    Public Function GetControl() As UserControl
    
        ' Bilanzen stehen ab Juli des Ernte- bzw. Kalenderjahres zur Verfügung
        If DateAndTime.Now.Month > 6 Then
            AddJahr(DateAndTime.Now.Year)
        End If

        ' dann für die Jahre davor Kalenderjahr und Ernte- bzw. Wirtschaftsjahr

    For Jahr As Integer = DateAndTime.Now.Year - 1 To DateAndTime.Now.Year - 3 Step -1
            ' With current year Y from July on, the list becomes "Y-1/Y", "Kalenderjahr Y-1",
            ' "Y-2/Y-1", and so on: 7 entries. Before July it starts at "Kalenderjahr Y-1" and has
            ' 6 entries.
            AddJahr(Jahr)

        Next
        VJahre.Parent = Me
        MDWerte.Parent = Me
        WasserWerte.Parent = Me
        StoffBasis.Parent = Me
        Dauergruenland.Parent = Me
        RauFutter.Parent = Me
        Zuschlaege.Parent = Me

        ' Collects the ids of stock-flow types marked PflanzeGrob; JahrEinrichten uses them to
        ' flag cultures as coarse fodder.
        Dim Grobes = (From G As StoffStromTyp In DirectCast(DModell.Stammdaten.StoffStromTyp, Stammdaten.StammdatenMasterString).GetList Where G.PflanzeGrob)

        For Each G In Grobes
            GrobFutterKeyList.Add(G.Id)
        Next

        'als Standard Ernte- bzw Kalenderjahr laden 
        If DateAndTime.Now.Month > 6 Then AktuellesJahr = JahresListe(1) Else AktuellesJahr = JahresListe(0)
        ' Index 1 in the second half of the year is "Kalenderjahr Y-1", and index 0 in the first
        ' half is the same entry. So the default is the previous calendar year in both cases.
        uBilanzen = New ucBilanzErstellen
        uBilanzen.DataContext = Me
        GetControl = uBilanzen
    End Function

    ''' <summary>
    ''' Adds the label "jahr-1/jahr" with True as the last argument for the current year. Any other
    ''' year gets a "Kalenderjahr jahr" entry with False first and then the "jahr-1/jahr" entry with
    ''' True.
    ''' </summary>
    Private Sub AddJahr(jahr As Integer)
        Dim sKj As String = $"Kalenderjahr {jahr}"
        Dim sWj As String = $"{jahr - 1}/{jahr}"


        If jahr = DateAndTime.Now.Year Then
            JahresListe.Add(New VmBilanzjahr(sWj, jahr, True))

        Else


            JahresListe.Add(New VmBilanzjahr(sKj, jahr, False))
            JahresListe.Add(New VmBilanzjahr(sWj, jahr, True))

        End If
    End Sub

    Private _AktuellerTabIndex As Integer = 0
    Public Property AktuellerTabIndex As Integer
        Get
            Return _AktuellerTabIndex
        End Get
        Set(value As Integer)
            _AktuellerTabIndex = value
            ' Switching to tab 3 lets VJahre refresh its data; the server error handler also
            ' changes tabs through this setter.
            If _AktuellerTabIndex = 3 Then VJahre.TabAktivated()
        End Set
    End Property

    Private _InProcess As Boolean
    Public Property InProcess As Boolean
        Get
            Return _InProcess
        End Get
        Set(value As Boolean)
            _InProcess = value
            OnPropertyChanged("InProcess")
        End Set
    End Property
    Public Property ShowStoffErgebnis As Boolean
    Public Property ShowDungErgebnis As Boolean
    Public ReadOnly Property BioGas As Boolean

        Get
            ' A BetriebsTyp with id 10 forces BioGas to True regardless of the setting; NurBioGas
            ' reports the same condition on its own.
            If DModell.AktuellerBetrieb.BetriebsTyp.Id = 10 Then Return True
            Return DModell.AktuelleSettings.BioGas
        End Get
    End Property


    Public ReadOnly Property NurBioGas As Boolean
        Get
            Return DModell.AktuellerBetrieb.BetriebsTyp.Id = 10
        End Get
    End Property


    Private _ErstelleDungBilanz As Boolean
    Public Property ErstelleDungBilanz As Boolean
        Get
            Return _ErstelleDungBilanz
        End Get
        Set(value As Boolean)
            _ErstelleDungBilanz = value
            OnPropertyChanged("ErstelleDungBilanz")
        End Set
    End Property

    Public Property AktuellerJahresWert As Jahreswert
    Public Property AnbauListe As New ObservableCollection(Of VmKulturErtrag)
    Public Property AnbauView As New ListCollectionView(AnbauListe)

    Private GrobFutterKeyList As New List(Of String)

    ''' <summary>
    ''' Runs TierePrüfen first, because WiederkäuerHalter decides both the coarse-fodder flag and
    ''' the grouping below.
    ''' </summary>
    Private Sub JahrEinrichten()
        TierePrüfen()

        'Verwendete Kulturen 
        AnbauListe.Clear()

        ' Groups the displayed plots of the current farm and year by main culture, use number and
        ' biogas flag, and sums their area into FL.
        Dim x = From A As Schlaege.Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values Where A.Anzeigen AndAlso A.Erntejahr = AktuellesJahr.Jahr AndAlso A.Betrieb Is DModell.AktuellerBetrieb
                Group A By A.Hauptkultur, A.NutzNummer, A.BioGas Into Group, FL = Sum(A.Flaeche)

        For Each kult In x
            ' Cultures without a balance code are left out of the list entirely.
            If String.IsNullOrWhiteSpace(kult.Hauptkultur.BWcodeBilanz) Then Continue For


            Dim kultEintrag As New VmKulturErtrag
            kultEintrag.KulturName = kult.Hauptkultur.Name
            kultEintrag.Fläche = kult.FL
            kultEintrag.NutzNummer = kult.NutzNummer
            kultEintrag.BioGas = kult.BioGas
            kultEintrag.KulturKey = kult.Hauptkultur.BWcodeBilanz
            kultEintrag.Bereich = CChar(kult.Hauptkultur.Kulturgruppe.KulturKategorie.Key)
            ' Use number 0 means main crop or set-aside; any other number is treated as a second
            ' crop.
            If kult.NutzNummer = 0 Then
                If kult.Hauptkultur.IstStillLegung Then
                    kultEintrag.Nutzung = "STILLGELEGT"
                    kultEintrag.IstStillgelgt = True
                    ' A set-aside culture keeps "gaerz" when that is its code; every other
                    ' set-aside code becomes "aaerz".
                    kultEintrag.KulturKey = If(kult.Hauptkultur.BWcodeBilanz = "gaerz", "gaerz", "aaerz")
                Else
                    kultEintrag.Nutzung = "HAUPTFRUCHT"
                End If
            Else
                kultEintrag.Nutzung = "ZWEITFRUCHT"
            End If

            Dim DokuErtrag As Double = 0
            'Ertrag der Kultur
            Dim Schläge = From S In DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Anzeigen AndAlso S.Erntejahr = AktuellesJahr.Jahr AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Hauptkultur Is kult.Hauptkultur AndAlso kult.BioGas = S.BioGas AndAlso S.NutzNummer = kult.NutzNummer

            ' IstKeinRaufutter is set False only here; the lookup uses BWCode, while KulturKey is
            ' taken from BWcodeBilanz.
            If WiederkäuerHalter AndAlso GrobFutterKeyList.Contains(kult.Hauptkultur.BWCode) Then kultEintrag.IstKeinRaufutter = False

            For Each Schlag In Schläge
                ' Only the first detail of each displayed harvest booking is read, and entries
                ' that are not ErDetail or are by-products are skipped.
                Dim Buchungen = From Z In Schlag.BuchungsZuordnungen.Values Where Z.Anzeigen AndAlso Z.Sammelbuchung.Anzeigen AndAlso Z.Sammelbuchung.Bereich = Buchen.BuchungsBereich.Ernte AndAlso Z.Sammelbuchung.Details.Count > 0

                For Each BuCht In Buchungen
                    Dim Ernte = TryCast(BuCht.Sammelbuchung.Details(0), Buchen.ErDetail)
                    If Ernte Is Nothing Then Continue For
                    If Ernte.Nebenprodukt Then Continue For
                    ' Sums GrundMenge/100 per booked area. For example, 8000 on 2 area units plus
                    ' 6000 on 1 gives 80*2 + 60*1 = 220.
                    DokuErtrag += Ernte.GrundMenge / 100 * BuCht.Einsatzflaeche
                Next

            Next

            If DokuErtrag > 0 Then
                ' Dividing by the group's total area gives an area-weighted yield: in the example,
                ' 220 / 3 = 73.3. With no bookings, DokuErtrag keeps its default.
                kultEintrag.DokuErtrag = DokuErtrag / kultEintrag.Fläche
            End If

            AnbauListe.Add(kultEintrag)
        Next


        AnbauView.GroupDescriptions.Clear()
        AnbauView.SortDescriptions.Clear()
        ' For ruminant holders the view first sorts and groups by IstKeinRaufutter, so the
        ' coarse-fodder cultures (False) come last. In all cases it then sorts by name.
        If WiederkäuerHalter Then
            AnbauView.SortDescriptions.Add(New SortDescription("IstKeinRaufutter", ListSortDirection.Descending))
            AnbauView.GroupDescriptions.Add(New PropertyGroupDescription("IstKeinRaufutter"))
        End If
        AnbauView.SortDescriptions.Add(New SortDescription("KulturName", ListSortDirection.Ascending))

        ' zugehörigen Datensatz aus den Jahreswerten laden 
        VJahre.JahreswerteEintragen(AktuellesJahr.Jahr, AktuellesJahr.HalbJahr)
        MDWerte.JahreswerteEintragen(AktuellesJahr.Jahr, AktuellesJahr.HalbJahr)
        Dauergruenland.JahreswerteEintragen(AktuellesJahr.Jahr, AktuellesJahr.HalbJahr)

        RauFutter.JahreswerteEintragen(AktuellesJahr.Jahr, AktuellesJahr.HalbJahr)
        OnPropertyChanged("VJahre")
        ' Only one yearly value per farm and year is expected; FirstOrDefault takes the first
        ' match.
        Dim AktDWert = (From JW As Jahreswert In DModell.Grunddaten.JahresWerte.JahresWertListe.Values Where JW.Betrieb Is DModell.AktuellerBetrieb AndAlso JW.Jahr = AktuellesJahr.Jahr).FirstOrDefault
        If AktDWert Is Nothing Then
            ' With no stored entry, a new Jahreswert for this farm and year is created; it is
            ' stored only when OnBilanzStart calls Speichern.
            AktuellerJahresWert = New Jahreswert(DModell.Grunddaten.JahresWerte)

            AktuellerJahresWert.Betrieb = DModell.AktuellerBetrieb
            AktuellerJahresWert.Jahr = AktuellesJahr.Jahr
        Else
            ' Edits happen on the result of Clone rather than on the entry in JahresWertListe.
            AktuellerJahresWert = AktDWert.Clone
        End If
        ' The three children share the same instance, so a change made through one is visible to
        ' the others and is saved by OnBilanzStart.
        WasserWerte.JahresWert = AktuellerJahresWert
        StoffBasis.JahresWert = AktuellerJahresWert
        RauFutter.JahresWert = AktuellerJahresWert
        OnPropertyChanged("AktuellerJahresWert")

    End Sub
    ''' <summary>
    ''' Lets the animal-stock screen trigger a recheck without reloading the whole year.
    ''' </summary>
    Public Sub OnTierbestand()
        TierePrüfen()
    End Sub

    Public Property TiereOK As Boolean
    Public Property IstTierhalter As Boolean
    Public Property WiederkäuerHalter As Boolean

    Private _KompostN As Integer = 50
    Public Property KompostN As Integer
        Get
            Return _KompostN
        End Get
        Set(value As Integer)
            _KompostN = value
            ' Clamps to the range 30 to 100: 120 becomes 100 and 10 becomes 30.
            If _KompostN < 30 Then _KompostN = 30
            If _KompostN > 100 Then _KompostN = 100
            OnPropertyChanged("KompostN")
        End Set
    End Property
    ''' <summary>
    ''' IstTierhalter is True when any displayed stock entry exists for the farm and year. TiereOK
    ''' is False when any such entry has no Tierart.
    ''' </summary>
    Private Sub TierePrüfen()
        ' Tierhaltung prüfen
        IstTierhalter = (From T As Tierbestand In DModell.Grunddaten.Tierbestand.Tierbestandsliste.Values Where T.Anzeigen AndAlso T.Jahr = AktuellesJahr.Jahr AndAlso T.Betrieb Is DModell.AktuellerBetrieb).Count > 0
        If IstTierhalter Then
            ' Wiederkäuerhaltung prüfen
            WiederkäuerHalter = (From T As Tierbestand In DModell.Grunddaten.Tierbestand.Tierbestandsliste.Values Where T.Anzeigen AndAlso T.Jahr = AktuellesJahr.Jahr AndAlso T.Betrieb Is DModell.AktuellerBetrieb AndAlso T.Tierart IsNot Nothing AndAlso (Not (T.Tierart.Gruppe <> "E" AndAlso T.Tierart.Gruppe <> "R") OrElse T.Tierart.Gruppe = "Z")).Count > 0

            TiereOK = (From T As Tierbestand In DModell.Grunddaten.Tierbestand.Tierbestandsliste.Values Where T.Anzeigen AndAlso T.Jahr = AktuellesJahr.Jahr AndAlso T.Betrieb Is DModell.AktuellerBetrieb AndAlso T.Tierart Is Nothing).Count = 0
        Else

            ' Without animals there is nothing to check, so TiereOK is True and the balance is not
            ' blocked.
            WiederkäuerHalter = False
            TiereOK = True
        End If
        OnPropertyChanged("TiereOK")
        OnPropertyChanged("IstTierhalter")
        OnPropertyChanged("WiederkäuerHalter")

    End Sub

    ''' <summary>
    ''' Sets ZugangGleichAusbringung on every mineral-fertilizer entry that only records spreading;
    ''' entries already True are left untouched.
    ''' </summary>
    Friend Sub OnAlleWählen()
        For Each MDsTyp In MDWerte.VerwendeteMineralduengeListe
            If MDsTyp.Mengenwert = VmMDjahr.MengenWerte.NurAusbringung Then
                If MDsTyp.ZugangGleichAusbringung = False Then
                    MDsTyp.ZugangGleichAusbringung = True
                End If
            End If
        Next
    End Sub

    Public ReadOnly Property DatenOK As Boolean
        Get
            ' Uses non-short-circuit And, so every child's DatenOK getter runs. VJahre counts only
            ' when a manure balance is requested, and StoffBasis only when the stock-flow balance
            ' setting is on.
            Return (If(ErstelleDungBilanz, VJahre.DatenOK, True)) And MDWerte.DatenOK And WasserWerte.DatenOK And If(DModell.AktuelleSettings.Stoffstrombilanz, StoffBasis.DatenOK, True) And Dauergruenland.DatenOK And TiereOK And RauFutter.DatenOK
        End Get
    End Property

    Enum EditTyp
        Tierbestand
        Stoffstrom
        Wirtschaftsduenger
    End Enum
    Public Sub OnWertEdit(value As EditTyp)
        ' RaiseEvent runs the handlers before the animal recheck, so an edit done inside a handler
        ' is already visible to TierePrüfen.
        RaiseEvent WertBearbeiten(value, AktuellesJahr.Jahr)
        If value = EditTyp.Tierbestand Then TierePrüfen()
    End Sub

    Public Sub DatenPrüfen()
        ' Only raises the change notice, so bindings re-read the computed DatenOK.
        OnPropertyChanged("DatenOK")
    End Sub

    Public Property HatFehler As Boolean

    Public Property ShowReload As Boolean

    Private WithEvents _BilanzRechner As BilanzRechner

    Public Property AkutellerDetailItemIndex As Integer

    ''' <summary>
    ''' Marks the matching result as visible, points its browser control at the created PDF, and
    ''' ends the busy state.
    ''' </summary>
    Private Sub _BilanzRechner_PDFangelgt(Pfad As String, InhaltTyp As BilanzRechner.PDFinhalt) Handles _BilanzRechner.PDFangelgt
        ShowReload = True
        Select Case InhaltTyp
            Case BilanzRechner.PDFinhalt.Stoffstrom
                ShowStoffErgebnis = True
                OnPropertyChanged("ShowStoffErgebnis")
                uBilanzen.webStoffbilanz.Source = New Uri(Pfad)
            Case BilanzRechner.PDFinhalt.Bilanz
                ShowDungErgebnis = True
                OnPropertyChanged("ShowDungErgebnis")
                uBilanzen.webDüngebilanz.Source = New Uri(Pfad)
        End Select
        OnPropertyChanged("ShowReload")
        InProcess = False
    End Sub

    Public Property FehlerListe As ObservableCollection(Of ErrorDetails)
    Private Sub _BilanzRechner_ServerFehler(ErrInfo As Generic.ICollection(Of ErrorDetails)) Handles _BilanzRechner.ServerFehler
        If ErrInfo.Count > 0 Then
            ' The list is created on the first errors and appended to on later ones. Switching to
            ' tab 1 shows them.
            If FehlerListe Is Nothing Then FehlerListe = New ObservableCollection(Of ErrorDetails)
            For Each Err As ErrorDetails In ErrInfo
                FehlerListe.Add(Err)
            Next
            If FehlerListe.Count <> 0 Then
                HatFehler = True
                AktuellerTabIndex = 1
                OnPropertyChanged("HatFehler")
                OnPropertyChanged("FehlerListe")
                OnPropertyChanged("AktuellerTabIndex")
            End If

        End If
    End Sub

    Private Sub _BilanzRechner_UnbehandelterFehler() Handles _BilanzRechner.UnbehandelterFehler
        ' Clears the busy state and re-raises DatenOK so the start button's state is evaluated
        ' again.
        InProcess = False
        OnPropertyChanged("DatenOK")
    End Sub

    ''' <summary>
    ''' Saves the current yearly value and every changed earlier year first, so that the calculation
    ''' reads the stored data.
    ''' </summary>
    Public Async Sub OnBilanzStart()
        'Stammdaten der erfassten Betriebsmittel speichern

        AktuellerJahresWert.Speichern(True, True, Nothing)

        'Stammdaten der erfassten N-Werte für Hof-Kompost und GD-Standort speichern
        For Each JW In VJahre.ChangeLog
            JW.Speichern(True, True, Nothing)

        Next


        'Rechnung ausführen
        _BilanzRechner = New BilanzRechner
        InProcess = True

        Dim Serverantwort As PortalClient.DüngeportalV3.BilanzBerechnungWsResponse = Await _BilanzRechner.BilanzErstellen(Me)


        'Bilanzwert übertragen 

        If Serverantwort Is Nothing Then
            InProcess = False
            ' A missing answer ends the busy state and moves the detail view to item 9.
            AkutellerDetailItemIndex = 9
            OnPropertyChanged("AkutellerDetailItemIndex")
        Else
            Try

                ' Converts the three-year average back into this year's share: average 40 with
                ' earlier years 50 and 30 gives 120 - 80 = 40. P does the same over six years with
                ' five earlier values.
                AktuellerJahresWert.N = CInt(Serverantwort.BilanzMehrjaehrigResponse.DurchschnittN * 3) - VJahre.VJ1N - VJahre.VJ2N
                AktuellerJahresWert.P = CInt(Serverantwort.BilanzMehrjaehrigResponse.DurchschnittP * 6) - VJahre.VJ1P - VJahre.VJ2P - VJahre.VJ3P - VJahre.VJ4P - VJahre.VJ5P

            Catch ex As Exception

            End Try

            OnPropertyChanged("AktuellerJahresWert")
        End If
    End Sub
#End Region


End Class

End Namespace
