' Serves as the view model behind the dialog for manure and digestate inflows and outflows of one
' reference farm. It exposes filtered, sorted collection views of farms, partners, movements and
' selectable periods. Each view gets its filter as a delegate to a small nested filter object. The
' properties for reference farm, partner, period, dates and display mode copy their value into
' that object and then reassign the delegate, which makes WPF refresh the view. The constructor
' must set the reference farm before selecting the current-year period, because that period's
' setter filters and looks up the year's digestate and start quantity.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Linq.Expressions
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.GrundDaten.Betriebe
Imports Datenmodel.Helpers
Imports System.Windows.Data
Imports Datenmodel.Betriebsmittel.ZuAbgaengeMengen
Imports Datenmodel.Betriebsmittel.WDZuAbgaengeMengen
Imports System.Windows
Imports DatenVerwaltung.Biogas
Imports ProFluraPrint
Imports Datenmodel.Stuff


Namespace Biogas
Public Class BiogasAnlagenVW
    Inherits Datenmodel.DatenViewMaster
    ''' <summary>
    ''' Held WithEvents so the model's BetriebWechsel event can be handled below.
    ''' </summary>
    Private WithEvents _DModell As Datenmodel.Daten = DModell
    ''' <summary>
    ''' Admits only farms that are displayed, not marked as partner, and not the empty-Id
    ''' placeholder the constructor adds; anything that is not a Betrieb is rejected.
    ''' </summary>
    Private Class BetriebeFilter
        Public Function Filter(item As Object) As Boolean
            Dim Betrieb As Datenmodel.GrundDaten.Betriebe.Betrieb = TryCast(item, Datenmodel.GrundDaten.Betriebe.Betrieb)
            Dim Ergebnis As Boolean?
            If Betrieb Is Nothing OrElse Not Betrieb.Anzeigen OrElse Betrieb.IstPartner Then
                Ergebnis = False
            Else
                Ergebnis = Not Betrieb.Id = Guid.Empty
            End If
            Return Ergebnis.Value
        End Function
    End Class
    ''' <summary>
    ''' Admits suppliers and recipients other than the reference farm, and always the empty-Id
    ''' placeholder, so it can be picked to mean no partner.
    ''' </summary>
    Private Class PartnerFilter
        Public Referenzbetrieb As Datenmodel.GrundDaten.Betriebe.Betrieb
        Public Function Filter(item As Object) As Boolean
            Dim Betrieb As Datenmodel.GrundDaten.Betriebe.Betrieb = TryCast(item, Datenmodel.GrundDaten.Betriebe.Betrieb)
            If Betrieb.Id = Guid.Empty Then Return True
            Return Not Betrieb Is Nothing AndAlso (Betrieb.Lieferant OrElse Betrieb.Abnehmer) AndAlso Not Betrieb Is Referenzbetrieb
        End Function
    End Class
    ''' <summary>
    ''' Decides which movements BewegungsView shows; the view model copies its settings into these
    ''' public fields and then reassigns the delegate.
    ''' </summary>
    Private Class BewegungsdatenFilter
        Public VonDatum As Date, BisDatum As Date
        Public Partner As Datenmodel.GrundDaten.Betriebe.Betrieb, Referenzbetrieb As Datenmodel.GrundDaten.Betriebe.Betrieb
        Public FilterModus As FilterModi = FilterModi.Aktiv
        Public AktuellerBetrieb As Datenmodel.GrundDaten.Betriebe.Betrieb
        Public ZeitraumModus As Integer
        ''' <summary>
        ''' Only non-simulated WdZuAbgangMenge records in which the reference farm is supplier or
        ''' recipient can pass. A selected partner with a real Id must be on either side; the empty
        ''' placeholder or Nothing lets all partners through. ZeitraumModus -1 keeps dates from
        ''' VonDatum to BisDatum, both days inclusive because times are dropped; a positive value
        ''' keeps that calendar year; any other value skips the date check. Then Aktiv keeps records
        ''' with Anzeigen, Ausgeblendet keeps records with geloescht, and any other mode keeps all.
        ''' </summary>
        Public Function Filter(item As Object) As Boolean
            Dim ZA As Datenmodel.Betriebsmittel.WDZuAbgaengeMengen.WdZuAbgangMenge = TryCast(item, Datenmodel.Betriebsmittel.WDZuAbgaengeMengen.WdZuAbgangMenge)
            Dim Ergebnis As Boolean
            If Not ZA Is Nothing Then
                If ZA.Simuliert Then Return False
                If ZA.Lieferant Is Referenzbetrieb Or ZA.Aufnehmer Is Referenzbetrieb Then
                    If Not AktuellerBetrieb Is Nothing AndAlso AktuellerBetrieb.Id <> Guid.Empty Then
                        If ZA.Lieferant Is AktuellerBetrieb Or ZA.Aufnehmer Is AktuellerBetrieb Then Ergebnis = True
                    Else
                        Ergebnis = True
                    End If
                    If Ergebnis Then
                        If ZeitraumModus = -1 Then
                            If ZA.Datum.Date < VonDatum.Date OrElse ZA.Datum.Date > BisDatum.Date Then
                                Ergebnis = False
                            End If
                        ElseIf ZeitraumModus > 0 Then
                            Ergebnis = (ZA.Datum.Year = ZeitraumModus)
                        End If
                    End If
                    If Ergebnis Then
                        If FilterModus = FilterModi.Aktiv Then
                            Ergebnis = ZA.Anzeigen
                        ElseIf FilterModus = FilterModi.Ausgeblendet Then
                            Ergebnis = ZA.geloescht
                        End If
                    End If
                End If
            End If

            Return Ergebnis
        End Function
    End Class
    Private _BetriebsView As ListCollectionView
    Private _JahresListe As Generic.List(Of Integer)
    Private _AktuellesJahr As Integer
    Public Overrides Function GetControl() As Controls.UserControl
        ' Each call points only the movement filter at the model's current farm, then resets the
        ' period filter to the current calendar year, which filters the movements at once.
        BewegungsFilter.Referenzbetrieb = DModell.AktuellerBetrieb
        AktuellesJahr = Now.Year
        Dim UC As System.Windows.Controls.UserControl = New ucBiogasAnlage
        UC.DataContext = Me
        Return UC
    End Function
    ''' <summary>
    ''' Hosts the control from GetControl in a modal container window owned by the main window; the
    ''' call blocks until that window closes.
    ''' </summary>
    Overrides Sub Show()
        MyBase.Show()
        Dim FW As New fwpContainerWindow
        FW.Title = "Zu- und Abgänge Wirtschaftsdünger"
        FW.Owner = DModell.MainWindow
        MyBase.Owner = FW
        FW.ChildContainer.Children.Add(GetControl())
        FW.ShowDialog()
    End Sub
    ''' <summary>
    ''' Every view is wired to its source before any refiltering setter runs; BewegungsView must
    ''' exist before PartnerBetrieb is assigned below, because that setter reassigns its filter.
    ''' </summary>
    Public Sub New(RefBetrieb As Betrieb)
        BewegungsCollection = DModell.Betriebsmittel.ZuAbGaenge.BewegungsListe.DataCollection
        BetriebsView = New ListCollectionView(DModell.BetriebsCollection)
        JahresListe = New Generic.List(Of Integer)
        PFilter = New PartnerFilter
        BewegungsFilter = New BewegungsdatenFilter
        BewegungsView = New ListCollectionView(DModell.Betriebsmittel.ZuAbGaenge.BewegungsListe.DataCollection)
        ZeitraumWertCollection = New ObservableCollection(Of Item)
        ZeitraumView = New ListCollectionView(ZeitraumWertCollection)
        PartnerListe = DModell.Grunddaten.Betriebe
        BewegungListe = DModell.Betriebsmittel.ZuAbGaenge
        ' This is set before AktuellerZeitraum because Gaerrestsuchen reads ReferenzBetrieb. The
        ' field is written directly, so only the partner filter is given the farm here; it is
        ' applied once PartnerView exists.
        _ReferenzBetrieb = RefBetrieb
        PFilter.Referenzbetrieb = RefBetrieb
        Dim BF As New BetriebeFilter
        BetriebsView.Filter = AddressOf BF.Filter
        Dim Key As Guid = Guid.Empty
        Dim B As Betrieb
        ' Adds a placeholder farm keyed by the empty Guid once, so the partner list offers a
        ' no-partner entry. Making it PartnerBetrieb sets the movement filter to accept every
        ' partner.
        If Not DModell.Grunddaten.Betriebe.BetriebsListe.ContainsKey(Key) Then
            B = New Betrieb(DModell.Grunddaten.Betriebe)
            B.Id = Key
            B.Kontakt = New Datenmodel.GrundDaten.Kontakte.Kontakt(DModell.Grunddaten.Kontakte)
            B.Id = Key
            DModell.Grunddaten.Betriebe.BetriebsListe.Add(B.Id, B)
            PartnerBetrieb = B
        End If
        PartnerView = New ListCollectionView(DModell.Grunddaten.Betriebe.BetriebsListe.DataCollection)
        PartnerView.SortDescriptions.Add(New SortDescription("Name", ListSortDirection.Ascending))
        FilterePartner()

        ' Groups the displayed manure movements by calendar year, newest first, so JahresListe
        ' gets its years in descending order. Years up to 2010 are dropped. The current year is
        ' appended when no movement has it, so the current-year selection below and AktuellesJahr
        ' find an entry.
        Dim JahresGruppen = DModell.Betriebsmittel.ZuAbGaenge.BewegungsListe.Values.Where(Function(Z) TypeOf Z Is WDZuAbgangMenge AndAlso Z.Anzeigen).OrderByDescending(Function(Z) Z.Datum).GroupBy(Function(Z) Z.Datum.Year, Function(Year, a) New With {Key .Year = Year, Key .Jahr = a})
        For Each D In JahresGruppen
            If D.Year > 2010 Then JahresListe.Add(D.Year)
        Next
        If Not JahresListe.Contains(Now.Year) Then JahresListe.Add(Now.Year)

        ' Id -1 asks for a custom date range, "Alle Daten" sets no Id, and each year entry carries
        ' the year as Id. Selecting the current-year entry runs the AktuellerZeitraum setter,
        ' which filters and looks up the year's digestate.
        ZeitraumWertCollection.Add(New Item With {.Id = -1, .Name = "Zeitraum festlegen"})
        ZeitraumWertCollection.Add(New Item With {.Name = "Alle Daten"})
        For Each J In JahresListe
            Dim it = New Item With {.Id = J, .Name = "Jahr " & J}
            ZeitraumWertCollection.Add(it)
            If J = Now.Year Then
                AktuellerZeitraum = it
            End If
        Next

        ' Descending by Name puts "Zeitraum festlegen" first, then the "Jahr" entries with newer
        ' years above older ones, since four-digit years compare like numbers as text, and "Alle
        ' Daten" last.
        ZeitraumView.SortDescriptions.Add(New SortDescription("Name", ListSortDirection.Descending))
        BewegungsView.SortDescriptions.Add(New SortDescription("Datum", ListSortDirection.Descending))
    End Sub
    ''' <summary>
    ''' Handled WithEvents so new movements can extend the year list; it is the same collection
    ''' BewegungsView wraps.
    ''' </summary>
    Private WithEvents BewegungsCollection As ObservableCollection(Of Datenmodel.Betriebsmittel.ZuAbgaengeMengen.ZuAbgangMenge)
    Public Property BetriebsView As ListCollectionView
        Get
            Return _BetriebsView
        End Get
        Set(ByVal value As ListCollectionView)
            _BetriebsView = value
        End Set
    End Property
    ''' <summary>
    ''' Forwards to the model's current farm; the change notification comes from the BetriebWechsel
    ''' handler below, not from this setter.
    ''' </summary>
    Public Property AktuellerBetrieb As Datenmodel.GrundDaten.Betriebe.Betrieb
        Get
            Return DModell.AktuellerBetrieb
        End Get
        Set(ByVal value As Datenmodel.GrundDaten.Betriebe.Betrieb)
            DModell.AktuellerBetrieb = value
        End Set
    End Property
    Private Sub _DModell_BetriebWechsel(value As Datenmodel.GrundDaten.Betriebe.Betrieb) Handles _DModell.BetriebWechsel
        OnPropertyChanged("AktuellerBetrieb")
    End Sub
    Public Property JahresListe As Generic.List(Of Integer)
        Get
            Return _JahresListe
        End Get
        Set(ByVal value As Generic.List(Of Integer))
            _JahresListe = value
        End Set
    End Property
    ''' <summary>
    ''' The chosen year becomes the period, whose setter filters the movements and looks up the
    ''' year's digestate.
    ''' </summary>
    Public Property AktuellesJahr As Integer
        Get
            Return _AktuellesJahr
        End Get
        Set(ByVal value As Integer)
            _AktuellesJahr = value
            ' First throws when no period entry has that Id.
            AktuellerZeitraum = ZeitraumWertCollection.First(Function(Z) Z.Id = value)
        End Set
    End Property
    ''' <summary>
    ''' Reassigning the delegate, even the same one, makes the view reevaluate every farm against
    ''' the partner filter's current Referenzbetrieb.
    ''' </summary>
    Private Sub FilterePartner()
        Try
            PartnerView.Filter = AddressOf PFilter.Filter

        Catch ex As Exception

        End Try
    End Sub
    Public Sub DoppelClick()
    End Sub
    Private AktuellerModus As ErfassungsModi
    ''' <summary>
    ''' Each New command fixes the capture mode and opens the editor for a new record.
    ''' </summary>
    Public Sub NeuAufnahme()
        AktuellerModus = ErfassungsModi.Aufnahme
        OnItemEdit(True)
    End Sub
    Public Sub NeuAbgabe()
        AktuellerModus = ErfassungsModi.Abgabe
        OnItemEdit(True)
    End Sub
    Public Sub NeuNaWaRo()
        AktuellerModus = ErfassungsModi.NaWaRo
        OnItemEdit(True)
    End Sub
    ''' <summary>
    ''' For an existing record the mode comes from the record: material type Id -999 means NaWaRo,
    ''' otherwise the reference farm as recipient means Aufnahme, and anything else Abgabe. A new
    ''' record is dated now and gets the reference farm as supplier for Abgabe, or as recipient for
    ''' Aufnahme and NaWaRo. Only a true dialog result saves the record.
    ''' </summary>
    Public Sub OnItemEdit(Neu As Boolean)
        If Not Neu Then
            If AktuelleBewegung?.Mittel IsNot Nothing AndAlso TryCast(AktuelleBewegung?.Mittel, WirtschaftsDuenger).WirtschaftsduengerTyp.Id = -999 Then
                AktuellerModus = ErfassungsModi.NaWaRo
            ElseIf AktuelleBewegung.Aufnehmer Is ReferenzBetrieb Then
                AktuellerModus = ErfassungsModi.Aufnahme
            Else
                AktuellerModus = ErfassungsModi.Abgabe
            End If
        End If
        Dim VM As New vmZuAbgang(AktuellerModus, AktuellerZeitraum.Id, ReferenzBetrieb)
        If Neu Then
            ' The new record gets its own container on the first model instance, sharing the
            ' movement list's MapObject.
            Dim EditBewegung As New WDZuAbgaengeMengen(Datenmodel.Daten.Instance(0))
            EditBewegung.MapObject = DModell.Betriebsmittel.ZuAbGaenge.MapObject
            VM.Daten = New WDZuAbgaengeMengen.WdZuAbgangMenge(EditBewegung)
            VM.Daten.Datum = Now
            If AktuellerModus = ErfassungsModi.Abgabe Then
                VM.Daten.Lieferant = ReferenzBetrieb
                If ReferenzBetrieb?.BetriebsTyp.Id = 10 Then VM.ZeigeStandardDuenger = False
            Else
                VM.Daten.Aufnehmer = ReferenzBetrieb
            End If
        Else
            VM.Daten = AktuelleBewegung.Clone(Nothing)
            VM.RefernzWD(VM.Daten.Mittel)
            ' TS is read before Material is assigned and written back afterwards, so the record's
            ' TS value survives the Material assignment.
            Dim TS As Integer? = VM.Daten.TS
            VM.Material = VM.Daten.Mittel
            VM.Daten.TS = TS
            ' Material type -998 opens the editor as an analysis with details and without standard
            ' manures; type 0 enables the standard display.
            If VM.Material.WirtschaftsduengerTyp.Id = -998 Then
                VM.IstAnalyse = True
                VM.HatDetails = True
                VM.ZeigeStandardDuenger = False
            ElseIf VM.Material.WirtschaftsduengerTyp.Id = 0 Then
                VM.ZeigeStandard = True
            End If
        End If


        VM.Daten.ViewModell = VM
        Dim FW As New fwpMaterialZuAbgang
        FW.DataContext = VM
        FW.Owner = DModell.MainWindow
        If FW.ShowDialog Then
            ' Only new records are remapped, and only when IstBGA is set on the model's current
            ' farm, which need not be ReferenzBetrieb. The chosen manure type selects the manure
            ' element whose key is built from the listed pair of numbers; types 3 and 4, and any
            ' others, keep the chosen material.
            If Neu AndAlso DModell.AktuellerBetrieb.IstBGA Then
                Select Case TryCast(VM.Daten.Mittel, WirtschaftsDuenger).WirtschaftsduengerTyp.Id
                    Case 1, 6 'Gärrest
                        VM.Daten.Mittel = DModell.Betriebsmittel.Wirtschftsduenger.GetElement(KeyFunktionen.GetUUIDfromValue(57, 7, Nothing))
                    Case 2 'Dicker
                        VM.Daten.Mittel = DModell.Betriebsmittel.Wirtschftsduenger.GetElement(KeyFunktionen.GetUUIDfromValue(57, 9, Nothing))
                    Case 104 'Input
                        VM.Daten.Mittel = DModell.Betriebsmittel.Wirtschftsduenger.GetElement(KeyFunktionen.GetUUIDfromValue(57, 5, Nothing))
                    Case 5
                        VM.Daten.Mittel = DModell.Betriebsmittel.Wirtschftsduenger.GetElement(KeyFunktionen.GetUUIDfromValue(57, 8, Nothing))
                    Case 3, 4
                End Select
            End If
            VM.Daten.Speichern(True, True, Nothing)
        End If
    End Sub
    Private PFilter As PartnerFilter

    ''' <summary>
    ''' Replaces any grouping; with value True the movements are grouped by the Bereich of their
    ''' Sammelbuchung.
    ''' </summary>
    Public Sub AnzeigeGruppieren(value As Boolean)
        BewegungsView.GroupDescriptions.Clear()
        If value Then
            BewegungsView.GroupDescriptions.Add(New PropertyGroupDescription("Sammelbuchung.Bereich"))
        End If
    End Sub
    ''' <summary>
    ''' Deletion flags the record geloescht and saves it, so it leaves the Aktiv mode and shows in
    ''' Ausgeblendet mode.
    ''' </summary>
    Public Sub OnItemDelete()
        If Not AktuelleBewegung Is Nothing AndAlso Prüfen.Rückfrage(Nothing, "") Then
            AktuelleBewegung.geloescht = True
            AktuelleBewegung.Speichern(True, True, Nothing)
        End If

    End Sub
    ''' <summary>
    ''' The delivery note's second argument is True when the reference farm received the movement;
    ''' the returned file is opened through the shell with its associated program.
    ''' </summary>
    Public Sub OnItemPrint()
        If AktuelleBewegung Is Nothing Then Exit Sub

        Dim Pfx As New Lieferschein("Lieferschein.pdf")
        Dim File As String = Pfx.create(AktuelleBewegung, ReferenzBetrieb Is AktuelleBewegung.Aufnehmer)
        Dim Info As New ProcessStartInfo With {
                .FileName = File, .UseShellExecute = True
            }
        Process.Start(Info)
    End Sub

    Public Property NurAbgabe As Boolean
    Private _FilterModus As FilterModi = FilterModi.Aktiv
    ''' <summary>
    ''' Stored here and in the movement filter, then the movements are refiltered.
    ''' </summary>
    Public Property FilterModus As FilterModi
        Get
            Return _FilterModus
        End Get
        Set(ByVal value As FilterModi)
            _FilterModus = value
            BewegungsFilter.FilterModus = value
            FiltereBewegungen()
        End Set
    End Property
    Private _ReferenzBetrieb As Datenmodel.GrundDaten.Betriebe.Betrieb

    ''' <summary>
    ''' Assigning the same farm does nothing. Otherwise both filters get the new farm, both views
    ''' refilter, and the year's digestate and start quantity are looked up again.
    ''' </summary>
    Public Property ReferenzBetrieb As Datenmodel.GrundDaten.Betriebe.Betrieb
        Get
            Return _ReferenzBetrieb
        End Get
        Set(ByVal value As Datenmodel.GrundDaten.Betriebe.Betrieb)
            If _ReferenzBetrieb Is value Then Exit Property
            _ReferenzBetrieb = value
            BewegungsFilter.Referenzbetrieb = value
            PFilter.Referenzbetrieb = value

            FilterePartner()

            FiltereBewegungen()
            Gaerrestsuchen()
        End Set
    End Property

    Private _PartnerBetrieb As Datenmodel.GrundDaten.Betriebe.Betrieb
    ''' <summary>
    ''' The empty-Id placeholder or Nothing removes the partner restriction from the movement
    ''' filter.
    ''' </summary>
    Public Property PartnerBetrieb As Datenmodel.GrundDaten.Betriebe.Betrieb
        Get
            Return _PartnerBetrieb
        End Get
        Set(ByVal value As Datenmodel.GrundDaten.Betriebe.Betrieb)
            _PartnerBetrieb = value
            BewegungsFilter.AktuellerBetrieb = value
            FiltereBewegungen()
        End Set
    End Property
    Private BewegungsFilter As BewegungsdatenFilter

    Public Property AktuelleBewegung As Datenmodel.Betriebsmittel.ZuAbgaengeMengen.ZuAbgangMenge

    ''' <summary>
    ''' Filled by Gaerrestsuchen, which raises the change notifications for this property and
    ''' JahresRestMenge itself, since these auto-properties raise none.
    ''' </summary>
    Public Property JahresGaerRest As WirtschaftsDuenger

    Public Property JahresRestMenge As Double?

    ''' <summary>
    ''' The date bounds only affect the movement filter while the selected period Id is -1.
    ''' </summary>
    Public Property DatumVon As Date?
        Set(ByVal value As Date?)
            _DatumVon = value
            BewegungsFilter.VonDatum = value
            FiltereBewegungen()
        End Set
        Get
            Return _DatumVon
        End Get
    End Property

    Public Property DatumBis As Date?

        Set(ByVal value As Date?)
            _DatumBis = value
            BewegungsFilter.BisDatum = value
            FiltereBewegungen()
        End Set
        Get
            Return _DatumBis
        End Get
    End Property

    Public Property ZeigeZeitraum As Boolean
    Public Property PartnerView As ListCollectionView
    Public Property BewegungsView As ListCollectionView
    ''' <summary>
    ''' Reassigning the filter delegate makes BewegungsView reevaluate each movement against the
    ''' current filter settings.
    ''' </summary>
    Private Sub FiltereBewegungen()
        BewegungsView.Filter = AddressOf BewegungsFilter.Filter
    End Sub
    ''' <summary>
    ''' Only additions are handled. A manure movement from a year not yet listed adds the year and a
    ''' "Jahr" entry, which ZeitraumView sorts into place. This path does not apply the
    ''' constructor's cut at 2010 or its Anzeigen check.
    ''' </summary>
    Private Sub BewegungsCollection_CollectionChanged(ByVal sender As Object, ByVal e As System.Collections.Specialized.NotifyCollectionChangedEventArgs) Handles BewegungsCollection.CollectionChanged
        If e.Action = NotifyCollectionChangedAction.Add Then
            For Each Eintrag In e.NewItems

                If TypeOf Eintrag Is WDZuAbgangMenge Then
                    If Not JahresListe.Contains(Eintrag.Datum.Year) Then
                        JahresListe.Add(Eintrag.Datum.Year)
                        ZeitraumWertCollection.Add(New Item With {.Id = Eintrag.Datum.Year, .Name = "Jahr " & Eintrag.Datum.Year})
                    End If
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Uses the selected period's Id as the year. For the reference farm it looks up the first
    ''' displayed manure of type 104 and the first displayed start quantity. HatJahreswert depends
    ''' only on the manure; JahresRestMenge stays Nothing when no start quantity matches.
    ''' </summary>
    Public Sub Gaerrestsuchen()
        JahresGaerRest = Nothing
        JahresRestMenge = Nothing
        HatJahreswert = False
        JahresGaerRest = (From WD In DModell.Betriebsmittel.Wirtschftsduenger.WDListe.Values Where Not WD.WirtschaftsduengerTyp Is Nothing AndAlso WD.WirtschaftsduengerTyp.Id = 104 AndAlso WD.Betrieb Is ReferenzBetrieb AndAlso WD.Anzeigen AndAlso WD.Jahr = _AktuellerZeitraum.Id).FirstOrDefault
        Dim JG As Datenmodel.Betriebsmittel.BetriebsmittelJahresStartMengen.BetriebsmittelJahresStartMenge
        JG = (From JM In DModell.Betriebsmittel.JahresStartMengen.StartMengen.Values Where JM.Betrieb Is ReferenzBetrieb AndAlso JM.Jahr = _AktuellerZeitraum.Id AndAlso JM.Anzeigen).FirstOrDefault
        If Not JG Is Nothing Then
            JahresRestMenge = JG.Menge
        End If

        HatJahreswert = Not JahresGaerRest Is Nothing
        OnPropertyChanged("JahresRestMenge")
        OnPropertyChanged("JahresGaerRest")
        OnPropertyChanged("HatJahreswert")

    End Sub
    Private _DatumVon As Date?

    Private _DatumBis As Date?

    Private WithEvents PartnerListe As Datenmodel.GrundDaten.Betriebe
    ''' <summary>
    ''' Changes to the farm list or to the movement list's MapObject refilter the matching view.
    ''' </summary>
    Private Sub PartnerListe_MapObjectChanged(ID As Guid) Handles PartnerListe.MapObjectChanged
        FilterePartner()
    End Sub
    Private Sub BewegungListe_MapObjectChanged(ID As Guid) Handles BewegungListe.MapObjectChanged
        FiltereBewegungen()
    End Sub
    Private WithEvents BewegungListe As Datenmodel.Betriebsmittel.ZuAbgaengeMengen

    ''' <summary>
    ''' HatJahreswert and ZeigeZeitraum raise no notification themselves; Gaerrestsuchen and the
    ''' AktuellerZeitraum setter raise it.
    ''' </summary>
    Public Property HatJahreswert As Boolean
    Public Property ZeitraumWertCollection As ObservableCollection(Of Item)
    Public Property ZeitraumView As ListCollectionView
    Private _AktuellerZeitraum As Item
    ''' <summary>
    ''' Id -1 shows the date inputs and defaults only the bounds not yet set, to one year back and
    ''' to now. Those setters refilter, and the explicit notifications update the bindings. Every
    ''' selection then refilters and repeats the digestate lookup, which reads _AktuellerZeitraum,
    ''' so the field is set first.
    ''' </summary>
    Public Property AktuellerZeitraum As Item
        Get
            Return _AktuellerZeitraum
        End Get
        Set(ByVal value As Item)
            _AktuellerZeitraum = value
            BewegungsFilter.ZeitraumModus = value.Id
            If value.Id = -1 Then
                ZeigeZeitraum = True
                If Not _DatumVon.HasValue Then
                    DatumVon = DateAdd(DateInterval.Year, -1, Now)
                    OnPropertyChanged("DatumVon")
                End If
                If Not _DatumBis.HasValue Then
                    DatumBis = Now
                    OnPropertyChanged("DatumBis")
                End If
            Else
                ZeigeZeitraum = False
            End If
            OnPropertyChanged("ZeigeZeitraum")
            FiltereBewegungen()
            Gaerrestsuchen()
        End Set
    End Property

End Class

End Namespace
