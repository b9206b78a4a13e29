' Drives the entry form for one collective booking (Sammelbuchung): it picks plots, crop groups,
' machine, staff, date and mode, and hands area and crop changes to a per-area detail view model.
' The constructor builds the farm, plot, template, machine, staff and device views; assigning
' Daten then creates the detail model, fills KulturListe, filters machines and staff and builds
' the mode list. Jahr must be set before Daten, because Daten's crop-group queries read it. Plot
' and crop events flow into FlächeRechnen and KulturwahlGeändert, and AktiveKulturGruppen is one
' list shared by the plot filter, every VMSchlag and the detail model. Item and ItemCheck set the
' b-flags that DatenOK combines for the save check.
Imports DatenErfassen.VMSchlag
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Media

Partial Public Class VMBuchen
    Inherits ViewModelMaster
    Implements ComponentModel.IDataErrorInfo

    ''' <summary>
    ''' Raised both when the detail model raises its own DatenVerwalten and when OnDatenVerwalten is
    ''' called, so listeners get one route for either source.
    ''' </summary>
    Public Event DatenVerwalten(Bereich As Datenmodel.Buchen.BuchungsBereich)
    Public Event ShowHandArbeit()
    ''' <summary>
    ''' Set after all views are built, so nothing in the setup steps can read it yet; HatXmlAuftrag
    ''' reads this property, while IstXmlAuftrag reads the separate XMLAutragsdaten.
    ''' </summary>
    Property XMLAuftrag As XmlAuftrag.AuftragsContainer
    ''' <summary>
    ''' Field initializers (MaschinenFilter, ECFilter, KulturView, DeviceView, AktuellerBetrieb) run
    ''' before this body, so the views they create already exist when the setup steps attach filters
    ''' to them. DeviceEinrichten reads DeviceView(0), so at least one terminal has to pass the
    ''' device filter.
    ''' </summary>
    Public Sub New(Auftrag As XmlAuftrag.AuftragsContainer)
        SchlagbereichEinrichten()
        BasisbereichEinrichten()
        ' With an XML order, terminals of type Keine are hidden from the device list.
        DeviceEinrichten(Auftrag IsNot Nothing)
        XMLAuftrag = Auftrag
    End Sub

    ReadOnly Property HatXmlAuftrag As Boolean
        Get
            Return XMLAuftrag IsNot Nothing
        End Get
    End Property

    Public Property BuchenWindow As Window

    Public Property NeuerSatz As VmNeuerSatz

    ''' <summary>
    ''' Only acts while a new set (NeuerSatz) is open. With Hand set, the set's own area is left as
    ''' it is and only the booking area shown here changes, rounded to two decimals (1.23456 becomes
    ''' 1.23). Detail must exist, because it is told about the change unconditionally.
    ''' </summary>
    Friend Sub OnFlächeMelden(Fläche As Double, Optional Hand As Boolean = False)
        If NeuerSatz IsNot Nothing Then
            If Hand = False Then
                NeuerSatz.Fläche = Fläche
            End If
            EinsatzFläche = Math.Round(Fläche, 2)
            OnPropertyChanged("EinsatzFläche")
            Detail.OnFlaechenänderung()
        End If
    End Sub

    Dim _Jahr As Integer
    ''' <summary>
    ''' Only a real change of year rebuilds the plot list, so setting the same year again keeps
    ''' current plot selections.
    ''' </summary>
    Public Property Jahr As Integer
        Get
            Return _Jahr
        End Get
        Set
            If _Jahr <> Value Then
                ' The list is cleared in place, so SchlagView, which wraps this same list, keeps
                ' working without being recreated.
                SchlagListe.Clear()
                _Jahr = Value
                ' The template filter reads this year, but the template view only applies it the
                ' next time VorlagenPrüfung reassigns its filter.
                VorlageFilter.Jahr = Value
                ' Only plots of the chosen harvest year that are both displayed and active get a
                ' row.
                Dim Liste = From S In DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Erntejahr = _Jahr AndAlso S.Anzeigen AndAlso S.Aktiv
                For Each Sch In Liste
                    ' Each plot row gets the shared AktiveKulturGruppen list itself, so later
                    ' changes to the crop selection are visible to every row without reassigning.
                    Dim NeuerSchlag = New VMSchlag(Me) With {.Daten = Sch, .KulturGruppen = AktiveKulturGruppen, .Multibetrieb = IstMultibetieb}
                    ' Area changes in any plot row recompute the booking total, and choosing a
                    ' plot passes its main crop to the detail model.
                    AddHandler NeuerSchlag.FlächenÄnderung, AddressOf FlächeRechnen
                    AddHandler NeuerSchlag.SchlagGewählt, AddressOf SchlagWahl
                    SchlagListe.Add(NeuerSchlag)

                    ' NminWert bookings get plots without variety rows.
                    If Bereich <> Datenmodel.Buchen.BuchungsBereich.NminWert Then
                        If Sch.SatzListe IsNot Nothing Then

                            For Each S In Sch.SatzListe
                                ' Every set of the plot gets a row model, but the water-guidance
                                ' column shows only for Pflanzenschutz with the WasserFuehrung
                                ' setting on and a set whose Wasserfuehrung Id is above 0.
                                Dim VMS = New VmBestellungSorte With {.Daten = S, .ParentSchlag = NeuerSchlag, .Wählbar = True, .WasserFührungSichtbar = ((Me.Bereich = Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz AndAlso DModell.AktuelleSettings.WasserFuehrung) AndAlso S.Wasserfuehrung.Id > 0)}
                                If DModell.ProgrammConfig.SmartSpray Then
                                    ' Each set row gets its own view over the spray programme
                                    ' collection, so Sprühprogramme can filter them one by one and
                                    ' count what remains per row.
                                    VMS.SprühPrgView = New ListCollectionView(DModell.Grunddaten.SpruehProgramme.ProgrammListe.DataCollection)
                                End If

                                ' Sets that are hidden or inactive are built but not added, so
                                ' they never appear as choices.
                                If S.Anzeigen AndAlso S.Aktiv Then
                                    NeuerSchlag.Sorten.Add(VMS)

                                End If
                            Next
                        End If
                    End If
                Next

            End If

        End Set
    End Property

    ''' <summary>
    ''' Reads and writes straight through to the tracking sequence, so Daten.TrackingSequenz has to
    ''' exist whenever this is bound.
    ''' </summary>
    Public Property AutoDokDauer As String
        Get
            Return Daten.TrackingSequenz.ManuelleZeit
        End Get
        Set(value As String)
            Daten.TrackingSequenz.ManuelleZeit = Value
        End Set
    End Property

    ''' <summary>
    ''' Formats the stored total as hours and minutes through DezimalToStunde; with no total the
    ''' text is empty.
    ''' </summary>
    Public ReadOnly Property GesamtDauer As String
        Get
            If _Daten.GesamtDauer IsNot Nothing Then
                Return DezimalToStunde(_Daten.GesamtDauer)
            Else
                Return ""
            End If
        End Get
    End Property


    ''' <summary>
    ''' Sums duration times area over displayed assignments only, e.g. 0.5 × 3 plus 1 × 1.25 gives
    ''' 2.75, shown as "2:45".
    ''' </summary>
    Public ReadOnly Property DauerAufSchlag As String
        Get
            Dim Dauer As Double
            For Each Z In Daten.Zuordnungen
                If Z.Anzeigen Then
                    Dauer += Z.Dauer * Z.Einsatzflaeche
                End If
            Next

            Return DezimalToStunde(Dauer)
        End Get
    End Property
    ''' <summary>
    ''' Splits decimal hours into whole hours and minutes: 2.75 gives 2 and 45, so "2:45". Minutes
    ''' are rounded to an integer, so 1.9999 yields 60 minutes, which the next step carries into
    ''' "2:00".
    ''' </summary>
    Private Function DezimalToStunde(value As Double) As String
        Dim Stunden = Math.Floor(value)
        Dim Minuten As Integer = ((value Mod 1) * 60)
        If Minuten = 60 Then
            Stunden += 1
            Minuten = 0
        End If
        Return $"{Stunden}:{Minuten:00}"
    End Function

    ''' <summary>
    ''' Set by the Daten setter for NminWert and SonstigeKosten, and makes DatenOK check only the
    ''' area and the detail model.
    ''' </summary>
    Private ReduzierteBasisdaten As Boolean

    Dim _Daten As Datenmodel.Buchen.Sammelbuchung
    Public Property Daten As Datenmodel.Buchen.Sammelbuchung
        Get
            Return _Daten
        End Get
        Set
            ' The reference staff member and machine are stored in the filters first, so the ones
            ' already on the booking stay visible even if the filters would otherwise hide them.
            _Daten = Value
            ReduzierteBasisdaten = False
            MaFilter.RefMitarbeiter = Value.Mitarbeiter
            MaschinenFilter.RefMachKombi = Value.maschinenKombi
            ' The booking area decides which detail model is created; each one gets this view
            ' model as its owner.
            Select Case _Daten.Bereich
                Case Datenmodel.Buchen.BuchungsBereich.Mechanisch
                    Detail = New vmMM(Me)

                Case Datenmodel.Buchen.BuchungsBereich.Bestellung
                    Detail = New vmBE(Me)
                    If Daten.MaschinenKombi IsNot Nothing Then
                        ' Bestellung passes an existing machine combination here and again after
                        ' the Select, so its detail model receives it twice.
                        Detail.MaschinenKombi(Daten.MaschinenKombi)
                    End If

                Case Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz
                    ' Pflanzenschutz only offers staff that hold the PSRecht flag (see
                    ' MitarbeiterFilter).
                    MaFilter.BrauchtPS = True

                    Detail = New vmPS(Me)
                    If _Daten.Taetigkeit Is Nothing Then
                        ' When no work step is set, a fixed work step fetched through
                        ' KeyFunktionen becomes the default for this area.
                        _Daten.Taetigkeit = DModell.Grunddaten.Arbeitsgaenge.GetElement(Datenmodel.Stuff.KeyFunktionen.GetUUIDfromValue(Datenmodel.Stuff.KeyFunktionen.UUIDArt.Arbeitsgang, 41, Nothing).Value)
                    End If

                Case Datenmodel.Buchen.BuchungsBereich.Mineraldüngung
                    Detail = New vmMD(Me)

                Case Datenmodel.Buchen.BuchungsBereich.Wirtschaftsdünger
                    Detail = New vmWD(Me)

                Case Datenmodel.Buchen.BuchungsBereich.Wassergabe
                    Detail = New vmWA(Me)

                Case Datenmodel.Buchen.BuchungsBereich.Ernte
                    Detail = New vmER(Me)

                Case Datenmodel.Buchen.BuchungsBereich.Kontrolle
                    Detail = New vmKO(Me)

                ' Weide creates no detail model, so Detail keeps its previous value, which is
                ' Nothing on first assignment.
                Case Datenmodel.Buchen.BuchungsBereich.Weide
                Case Datenmodel.Buchen.BuchungsBereich.NminWert
                    Detail = New vmNmin(Me)
                    ReduzierteBasisdaten = True

                Case Datenmodel.Buchen.BuchungsBereich.SonstigeKosten
                    Detail = New vmSonstige(Me)
                    ReduzierteBasisdaten = True

            End Select
            ' Parent is set after creation for every area that built a detail model, and the
            ' booking's machine is handed over so it can derive its own values.
            If Detail IsNot Nothing Then
                Detail.Parent = Me
                Detail?.MaschinenKombi(Value.MaschinenKombi)
            End If

            ' Gives the data object a back-reference to this view model.
            _Daten.ViewModell = Me

            ' Schläge gruppieren und Kulturen aktivieren
            ' Vorauswahl KulturGruppe Hauptkultur Kulturen
            Dim Gruppierung
            ' A booking without assignments offers every crop group found on displayed plots of
            ' the year; one with assignments offers only groups that those assignments already
            ' use.
            If _Daten.Zuordnungen.Count = 0 Then
                Gruppierung = From Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values Where Schlag.Erntejahr = Jahr And Schlag.Anzeigen AndAlso Schlag.Hauptkultur IsNot Nothing AndAlso Schlag.Hauptkultur.Kulturgruppe IsNot Nothing _
                             Group By Kulturgruppe = Schlag.Hauptkultur.Kulturgruppe Into Kultur = Group
                ' bereits vorhandene Zuordnungen aktivieren
            Else

                Gruppierung = From Schlag In _Daten.Zuordnungen Where Schlag.Schlag.Hauptkultur?.Kulturgruppe IsNot Nothing _
                            Group By Kulturgruppe = Schlag.Schlag.Hauptkultur.Kulturgruppe Into Kultur = Group

            End If
            For Each GR In Gruppierung
                ' Each crop-group choice reports selection changes to KulturwahlGeändert.
                Dim LVM = New VMKulturwahl With {.KulturGruppe = GR.Kulturgruppe}
                With LVM
                    AddHandler .KulturGewählt, AddressOf KulturwahlGeändert
                End With

                ' New bookings list container groups only for Mechanisch, Mineraldüngung and
                ' Wirtschaftsdünger. Edits list containers too; category "X" is always left out.
                If IstNeuBuchung Then
                    If (LVM.KulturGruppe.KulturKategorie.Key <> "X" AndAlso Not GR.Kulturgruppe.IstContainer) Then
                        KulturListe.Add(LVM)
                    End If

                    If LVM.KulturGruppe.IstContainer AndAlso ((Me.Bereich = Datenmodel.Buchen.BuchungsBereich.Mechanisch OrElse Me.Bereich = Datenmodel.Buchen.BuchungsBereich.Mineraldüngung) OrElse Me.Bereich = Datenmodel.Buchen.BuchungsBereich.Wirtschaftsdünger) Then
                        KulturListe.Add(LVM)
                    End If
                Else
                    If (LVM.KulturGruppe.KulturKategorie.Key <> "X") Then
                        KulturListe.Add(LVM)
                    End If
                End If
            Next

            ' Adds crop groups that occur only on sets (not as a plot's main crop) for the same
            ' year. Groups are matched by reference, and these additions skip the category and
            ' container rules applied above.
            Dim Saatgruppe = From Satz In DModell.Grunddaten.SatzDaten.SatzListe.Values Where (Satz.Schlag IsNot Nothing AndAlso Satz.Schlag.Erntejahr = Jahr) And Satz.Anzeigen _
                            Group By Kulturgruppe = Satz.Kultur.Kulturgruppe Into Kultur = Group
            For Each SaGr In Saatgruppe
                If KulturListe.FirstOrDefault(Function(SK) SK.KulturGruppe Is SaGr.Kulturgruppe) Is Nothing Then
                    Dim NVM = New VMKulturwahl With {.KulturGruppe = SaGr.Kulturgruppe}
                    AddHandler NVM.KulturGewählt, AddressOf KulturwahlGeändert
                    KulturListe.Add(NVM)
                End If
            Next


            ' Sorts the crop choices by group name for display.
            KulturView.SortDescriptions.Add(New ComponentModel.SortDescription("KulturGruppe.Name", ComponentModel.ListSortDirection.Ascending))

            ' Must be set before FiltereMaschinen, because MaschinensatzFilter compares each
            ' machine's Einsatzbereich with it.
            MaschinenFilter.Erfassungsmodus = Daten.Bereich


            FiltereMaschinen()

            ' A booked entry also lists universal staff, so the staff member already on it can
            ' still be shown.
            If Daten.Status = Datenmodel.Buchen.BuchungsStatus.Gebucht Then
                MaFilter.Universal = True
            End If

            FilterMitarbeiter()
            AuftragsKopfEinrichten()
            ' Pflanzenschutz groups hand work, contractors and dropped combinations before sorting
            ' by area and name; the other areas list higher area Ids first and then sort by name.
            If Daten.Bereich = Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz Then
                MaschinenView.SortDescriptions.Add(New ComponentModel.SortDescription("Handarbeit", ComponentModel.ListSortDirection.Ascending))
                MaschinenView.SortDescriptions.Add(New ComponentModel.SortDescription("Dienstleister", ComponentModel.ListSortDirection.Ascending))
                MaschinenView.SortDescriptions.Add(New ComponentModel.SortDescription("Entfaellt", ComponentModel.ListSortDirection.Ascending))
                MaschinenView.SortDescriptions.Add(New ComponentModel.SortDescription("Einsatzbereich.Id", ComponentModel.ListSortDirection.Ascending))
                MaschinenView.SortDescriptions.Add(New ComponentModel.SortDescription("Name", ComponentModel.ListSortDirection.Ascending))
            Else
                MaschinenView.SortDescriptions.Add(New ComponentModel.SortDescription("Einsatzbereich.Id", ComponentModel.ListSortDirection.Descending))
                MaschinenView.SortDescriptions.Add(New ComponentModel.SortDescription("Name", ComponentModel.ListSortDirection.Ascending))
            End If

            ' The detail model gets the current booking date only after all the setup above, so
            ' date-dependent logic sees the final state.
            If Detail IsNot Nothing Then
                Detail.BuchungsDatum(_Datum)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Applies the machine filter and may pick a machine automatically for new bookings. When
    ''' nothing matches and dropped combinations are hidden, it turns them on and runs once more;
    ''' because ShowEntfällt is then True, the retry happens at most once.
    ''' </summary>
    Private Sub FiltereMaschinen()
        MaschinenView.Filter = New Predicate(Of Object)(AddressOf MaschinenFilter.Filter)

        If MaschinenView.Count = 0 AndAlso Not MaschinenFilter.ShowEntfällt Then
            MaschinenFilter.ShowEntfällt = True
            FiltereMaschinen()

        ElseIf MaschinenView.Count = 1 Then
            ' A single visible machine is chosen only for new bookings; edits keep their stored
            ' machine.
            If IstNeuBuchung Then
                AktuelleMaschine = MaschinenView(0)
            End If
        Else
            ' Counts visible machines whose Einsatzbereich equals the mode exactly; machines that
            ' pass only through the paired second area are not counted.
            Dim Anzahl = (From M As Datenmodel.GrundDaten.MaschinenKombinationen.MaschinenKombi In MaschinenView Where M.Einsatzbereich IsNot Nothing AndAlso M.Einsatzbereich.Id = MaschinenFilter.Erfassungsmodus).Count
            If IstNeuBuchung Then
                ' Example: three visible machines, one for Pflanzenschutz and two for
                ' Mineraldüngung, in Pflanzenschutz mode gives a count of 1, so that one becomes
                ' the current machine.
                If Anzahl = 1 Then
                    For Each M As Datenmodel.GrundDaten.MaschinenKombinationen.MaschinenKombi In MaschinenView
                        If M.Einsatzbereich?.Id = MaschinenFilter.Erfassungsmodus Then
                            AktuelleMaschine = M
                        End If
                    Next
                End If
            End If


        End If
    End Sub


    ''' <summary>
    ''' Lets callers such as the detail model make bindings reread DatenOK after they change.
    ''' </summary>
    Friend Sub DatenCheck()
        OnPropertyChanged("DatenOK")
    End Sub

    ''' <summary>
    ''' Declared WithEvents, so the Handles clauses below follow whichever detail model is assigned
    ''' and drop the old one.
    ''' </summary>
    Private WithEvents _Detail As DetailMaster
    Public Property Detail As DetailMaster
        Get
            Return _Detail
        End Get
        Set(value As DetailMaster)
            _Detail = value
        End Set
    End Property

#Region "Schlagbereich"
    ''' <summary>
    ''' Created in SchlagbereichEinrichten and updated by the Jahr setter and VorlagenPrüfung.
    ''' </summary>
    Private VorlageFilter As VorlagenFilter
    ''' <summary>
    ''' Turned off during bulk selection changes so FlächeRechnen does not run for every plot;
    ''' callers switch it back on and call FlächeRechnen once.
    ''' </summary>
    Friend Rechnen As Boolean = True

    Private Sub SchlagbereichEinrichten()
        Try


            For Each Be In DModell.Grunddaten.Betriebe.BetriebsListe.Values
                ' Farms that are partners, deleted, flagged IstBGA or without an Id are left out,
                ' and so are farms without a BetriebsTyp, because the null comparison counts as
                ' false in the condition.
                If Not Be.IstPartner AndAlso Not Be.geloescht AndAlso Not Be.IstBGA AndAlso Not Be.Id = Guid.Empty AndAlso Be.BetriebsTyp?.Id < 8 Then
                    ' Every offered farm starts selected, so all of its plots pass the farm check
                    ' from the start.
                    Dim NB = New VMBetrieb With {.Daten = Be, .Gewählt = True}
                    AddHandler NB.AuswahlGeändert, AddressOf BetriebsWahl
                    AktiveBetriebe.Add(Be)
                    BetriebListe.Add(NB)

                End If
            Next
            ' The farm view and the plot view both wrap plain lists that are filled in place.
            BetriebsView = New ListCollectionView(BetriebListe)

            SchlagView = New ListCollectionView(SchlagListe)
            ' Plots are grouped by their main crop name and sorted by plot number within each
            ' group.
            SchlagView.GroupDescriptions.Add(New PropertyGroupDescription("Daten.Hauptkultur.Name"))
            SchlagView.SortDescriptions.Add(New ComponentModel.SortDescription("Daten.SchlagNr", ComponentModel.ListSortDirection.Ascending))

            SchlägeFilter = New SchlagFilter
            ' The filter receives the AktiveBetriebe list itself, so farm changes in BetriebsWahl
            ' show up in it directly.
            SchlägeFilter.Betriebe = AktiveBetriebe
            ' KultGruppen is still unset here, so SchlagFilter hides every plot until a crop group
            ' is chosen.
            SchlagFilterAnwenden()

            VorlagenView = New ListCollectionView(DModell.Buchungen.Vorlagen.VorlagenListe.DataCollection)
            VorlageFilter = New VorlagenFilter
            ' At this point VorlageFilter still holds its default year and no crop group, so the
            ' template view is filtered against those defaults until a year and crop are set.
            VorlagenPrüfung()
        Catch ex As Exception
            ' Any error during setup is shown through FehlerWindow with this method's context, and
            ' the remaining setup steps of this method are skipped.
            Datenmodel.Print.FehlerWindow(ex, "DatenErfassen -> VMBuchen -> SchlagbereichEinrichten", 110, False, Nothing)
        End Try

    End Sub


    ''' <summary>
    ''' Rebuilds the booking area and the current set from the visible plots. Skipped while Rechnen
    ''' is off or before a detail model exists.
    ''' </summary>
    Friend Sub FlächeRechnen()
        If Rechnen AndAlso Detail IsNot Nothing Then
            Detail.AktuellerSatz = Nothing
            EinsatzFläche = 0
            Dim UGS As Boolean
            ' Only plots that pass the current filter count, so plots hidden by farm or crop
            ' filtering add nothing even if they were selected before.
            For Each SV As VMSchlag In SchlagView
                If SV.AlleGewählt AndAlso SV.Daten.Unterglas Then
                    UGS = True
                End If
                EinsatzFläche += SV.EinsatzFläche
                ' The current set comes from the first plot in view order that has sets and area
                ' above 0; inside it every chosen set overwrites the previous one, so the last
                ' chosen set wins. Example: plot A with 2 ha and chosen sets s1 and s2 plus plot B
                ' with 1 ha give area 3 and set s2.
                If Detail.AktuellerSatz Is Nothing AndAlso Not SV.HatKeineSorten Then
                    If SV.EinsatzFläche > 0 Then
                        For Each S In SV.Sorten
                            If S.Gewählt Then
                                Detail.AktuellerSatz = S.Daten
                                ' Under glass is flagged when a fully selected plot is under glass
                                ' or the chosen set of that first plot is.
                                If S.Daten.Unterglas Then
                                    UGS = True

                                End If
                            End If
                        Next
                    End If
                End If
            Next
            OnPropertyChanged("EinsatzFläche")
            OnPropertyChanged("DauerAufSchlag")
            ' The detail model is told about the new area before the under-glass flag is updated.
            Detail.OnFlaechenänderung()
            Detail.UG = UGS

        End If
    End Sub

    ''' <summary>
    ''' Choosing a plot whose main crop is not a container passes that crop to the detail model
    ''' together with the active groups; the main crop must be set.
    ''' </summary>
    Friend Sub SchlagWahl(value As Datenmodel.GrundDaten.Schlaege.Schlag)
        If value IsNot Nothing AndAlso value.Hauptkultur.IstContainer = False Then
            If Detail IsNot Nothing Then
                Detail.GewählteKulturGruppen(AktiveKulturGruppen, value.Hauptkultur)
            End If
        End If
    End Sub

    Public Property EinsatzFläche As Double

    ''' <summary>
    ''' Sums each plot's own weighted area for plots that are fully or partly selected (AlleGewählt
    ''' True or Nothing); plots with False add nothing.
    ''' </summary>
    Public Function GewichteteFläche(Iststreifenspritzung As Boolean) As Double
        Dim Fläche As Double
        For Each V As VMSchlag In SchlagView
            If Not V.AlleGewählt.HasValue OrElse V.AlleGewählt Then
                Fläche += V.GewichtetFläche(Iststreifenspritzung)
            End If
        Next
        Return Fläche
    End Function

    Dim _AktuelleVorlage As Datenmodel.Buchen.Vorlagen.Vorlage
    ''' <summary>
    ''' Applies a saved template: clears all visible plot selections, then selects the plots and
    ''' sets the template lists, and recomputes the area once at the end. Setting Nothing just
    ''' clears the selection.
    ''' </summary>
    Public Property AktuelleVorlage As Datenmodel.Buchen.Vorlagen.Vorlage
        Get
            Return _AktuelleVorlage
        End Get
        Set
            Rechnen = False
            _AktuelleVorlage = Value

            For Each SV As VMSchlag In SchlagView
                SV.Abwählen()
            Next

            If _AktuelleVorlage IsNot Nothing Then
                ' The current crop must already be chosen here, because its group is compared with
                ' each template entry.
                Dim Gruppe = AktuelleKultur.KulturGruppe
                For Each VL In _AktuelleVorlage.DetailListe
                    ' Each entry's crop group comes from its set's crop when it has a set, or else
                    ' from the plot's main crop, and the matching crop choice is searched in
                    ' KulturListe.
                    Dim SKW = KulturListe.FirstOrDefault(Function(SK) SK.KulturGruppe Is If(VL.Satz Is Nothing, VL.Schlag.Hauptkultur.Kulturgruppe, VL.Satz.Kultur.Kulturgruppe))
                    ' A template that spans more than the current group switches on
                    ' multi-selection before the group is ticked, so the reset done by the
                    ' MultiWahl setter does not undo the tick.
                    If Gruppe IsNot SKW.KulturGruppe AndAlso Not MultiWahl Then
                        MultiWahl = True
                        OnPropertyChanged("MultiWahl")
                    End If
                    SKW.Gewählt = True

                    ' Hidden entries still tick their crop group but select no plot or set.
                    If VL.Anzeigen Then
                        For Each S As VMSchlag In SchlagView
                            If S.Daten.Id = VL.Schlag.Id Then
                                ' An entry without a set selects the whole plot; one with a set
                                ' selects only the set row with the same Id.
                                If VL.Satz Is Nothing Then
                                    S.AlleGewählt = True
                                Else
                                    For Each NS In S.Sorten
                                        If NS.Daten.Id = VL.Satz.Id Then
                                            NS.Gewählt = True
                                        End If
                                    Next
                                End If


                            End If
                        Next




                    End If
                Next
            End If
            OnPropertyChanged("AktuelleVorlage")
            Rechnen = True
            FlächeRechnen()
        End Set
    End Property

    ''' <summary>
    ''' Saves the current selection as a new template for the current crop group, farm and year once
    ''' the name dialog is confirmed, then refilters the template list.
    ''' </summary>
    Public Sub OnVorlageSpeichern()
        Dim VN = New fwpVorlagenname
        If VN.ShowDialog Then
            Dim VLage = New Datenmodel.Buchen.Vorlagen.Vorlage(DModell.Buchungen.Vorlagen)
            VLage.Name = VN.txName.Text
            VLage.Kultur = AktuelleKultur.KulturGruppe
            VLage.Betrieb = AktuellerBetrieb
            VLage.Jahr = Jahr
            VorlagenWerteEinpflegen(Vlage)
            VorlagenPrüfung()
        End If
    End Sub
    ''' <summary>
    ''' Marks the template as deleted and saves it instead of removing it, then reapplies the
    ''' template filter.
    ''' </summary>
    Public Sub OnVorlageLöschen()
        If MsgBox("Soll die Vorlage '" & AktuelleVorlage.Name & "' gelöscht werden?", vbQuestion + vbYesNo, "ProFlura") = vbYes Then

            AktuelleVorlage.geloescht = True
            AktuelleVorlage.Speichern(True, True, Nothing)
            VorlagenPrüfung()
        End If
    End Sub

    ''' <summary>
    ''' Hides all details first so that VorlagenWerteEinpflegen shows again only those still
    ''' selected; deselected details are kept but stay hidden.
    ''' </summary>
    Public Sub OnVorlageÄndern()
        For Each D In AktuelleVorlage.DetailListe
            D.Anzeigen = False
        Next
        VorlagenWerteEinpflegen(AktuelleVorlage)
    End Sub

    ''' <summary>
    ''' Writes the visible plot selection into a template and saves it once at the end. The local
    ''' Detail is the detail table used as owner for new entries and hides the Detail property
    ''' inside this method.
    ''' </summary>
    Private Sub VorlagenWerteEinpflegen(VLage As Datenmodel.Buchen.Vorlagen.Vorlage)
        Dim Detail = DModell.Buchungen.VorlagenDetail
        For Each SV As VMSchlag In SchlagView
            ' Plots without sets are stored as one entry per fully selected plot with Faktor 0.
            If SV.HatKeineSorten Then
                If SV.AlleGewählt Then
                    ' An entry that already exists for the plot is shown again instead of being
                    ' added twice; entries are matched by object reference.
                    Dim VL = VLage.DetailListe.FirstOrDefault(Function(V) V.Schlag Is SV.Daten)
                    If VL Is Nothing Then
                        Dim DV = New Datenmodel.Buchen.VorlagenDetails.VorlagenDetail(Detail)
                        DV.Vorlage = VLage
                        DV.Faktor = 0
                        DV.Schlag = SV.Daten
                        VLage.DetailListe.Add(DV)
                    Else
                        VL.Anzeigen = True
                    End If
                End If
            Else
                ' Plots with sets store one entry per chosen set in the plot's chosen view,
                ' carrying the set's Faktor; an existing plot-and-set entry is shown again.
                For Each S As VmBestellungSorte In SV.GeWählteView
                    If S.Gewählt Then
                        Dim VL = VLage.DetailListe.FirstOrDefault(Function(V) V.Schlag Is SV.Daten And V.Satz Is S.Daten)
                        If VL Is Nothing Then
                            Dim DV = New Datenmodel.Buchen.VorlagenDetails.VorlagenDetail(Detail)
                            DV.Vorlage = VLage
                            DV.Faktor = S.Faktor
                            DV.Schlag = SV.Daten
                            DV.Satz = S.Daten
                            VLage.DetailListe.Add(DV)
                        Else
                            VL.Anzeigen = True
                        End If
                    End If

                Next
            End If

        Next
        VLage.Speichern(True, True, Nothing)
    End Sub


    ''' <summary>
    ''' With NeueKombi, takes a temporary combination from the machine manager, registers it in the
    ''' combination map when its Id is new and ties it to the current area; otherwise it only opens
    ''' the machine manager.
    ''' </summary>
    Public Sub OnMachinenKomi(NeueKombi As Boolean)
        Dim MV = New DatenVerwaltung.MaschinenVerwaltung.MaschinenVW
        If NeueKombi Then
            ' Setting AktuelleMaschine runs its own setter before the map check, so detail model
            ' and contractor flag are updated first.
            AktuelleMaschine = MV.GetTempKombi
            If AktuelleMaschine IsNot Nothing Then
                If Not DModell.Grunddaten.MaschinenKombinationen.MaschinenKombiListe.ContainsKey(AktuelleMaschine.Id.Value) Then
                    DModell.Grunddaten.MaschinenKombinationen.addToMap(AktuelleMaschine)
                End If
                AktuelleMaschine.Einsatzbereich = DModell.Stammdaten.Einsatzbereich.GetElement(Daten.Bereich)
                ' Making it the filter's reference combination keeps it visible even though it
                ' would not pass the normal area rules.
                MaschinenFilter.RefMachKombi = AktuelleMaschine
                FiltereMaschinen()
                OnPropertyChanged("AktuelleMaschine")
            End If

        Else
            MV.Show()
        End If
    End Sub

    ''' <summary>
    ''' Only opens the staff manager; the staff view is not refiltered here.
    ''' </summary>
    Public Sub OnMitarbeiter()
        Dim MV = New DatenVerwaltung.MitarbeiterVerwaltung.MitarbeiterVW
        MV.Show()
    End Sub
#End Region


    ''' <summary>
    ''' Toggles all visible plots: when the first visible plot reports everything selected, all
    ''' visible plots are cleared, otherwise all are selected. The area is recomputed once
    ''' afterwards.
    ''' </summary>
    Public Sub OnAlleWählen()
        Rechnen = False
        If SchlagView.Count > 0 AndAlso SchlagView(0)!AlleGewählt Then
            For Each SV As VMSchlag In SchlagView
                SV.Abwählen()
            Next

        Else
            For Each SV As VMSchlag In SchlagView
                SV.AlleGewählt = True
            Next
        End If
        Rechnen = True
        FlächeRechnen()
    End Sub


    Public Property IstNeuBuchung As Boolean
    Public Property ShowMultiWahl As Boolean
    ''' <summary>
    ''' SchlagView wraps this list, and the Jahr setter refills it in place.
    ''' </summary>
    Public Property SchlagListe As List(Of VMSchlag) = New List(Of VMSchlag)
    Public Property SchlagView As ListCollectionView
    ''' <summary>
    ''' Passed on to each new plot row in the Jahr setter.
    ''' </summary>
    Public Property IstMultibetieb As Boolean

    Dim BetriebListe As List(Of VMBetrieb) = New List(Of VMBetrieb)
    Dim AktiveBetriebe As List(Of Datenmodel.GrundDaten.Betriebe.Betrieb) = New List(Of Datenmodel.GrundDaten.Betriebe.Betrieb)
    ''' <summary>
    ''' Starts as a farm fetched through KeyFunktionen and is stored on templates saved by
    ''' OnVorlageSpeichern.
    ''' </summary>
    Public Property AktuellerBetrieb As Datenmodel.GrundDaten.Betriebe.Betrieb = DModell.Grunddaten.Betriebe.GetElement(Datenmodel.Stuff.KeyFunktionen.GetUUIDfromValue(Datenmodel.Stuff.KeyFunktionen.UUIDArt.Betrieb, 1, Nothing).Value)
    ''' <summary>
    ''' Adds or removes the farm in the shared list and reapplies the plot filter so the plot list
    ''' follows the farm checkboxes.
    ''' </summary>
    Private Sub BetriebsWahl(Value As Datenmodel.GrundDaten.Betriebe.Betrieb, Gewählt As Boolean)
        If Gewählt Then
            AktiveBetriebe.Add(Value)
        Else
            AktiveBetriebe.Remove(Value)
        End If

        SchlägeFilter.Betriebe = AktiveBetriebe
        SchlagFilterAnwenden()
    End Sub
    Private SchlägeFilter As SchlagFilter
    ''' <summary>
    ''' Reassigning the predicate makes the view evaluate every plot again, so this also serves as
    ''' the refresh after a filter field changes.
    ''' </summary>
    Private Sub SchlagFilterAnwenden()
        SchlagView.Filter = New Predicate(Of Object)(AddressOf SchlägeFilter.Filter)
    End Sub

    ''' <summary>
    ''' Decides which plot rows the plot view shows, based on the selected farms, the active crop
    ''' groups and, with NurBebucht, on what is already selected.
    ''' </summary>
    Class SchlagFilter
        Public Betriebe As List(Of Datenmodel.GrundDaten.Betriebe.Betrieb)
        Public KultGruppen As List(Of Datenmodel.GrundDaten.KulturGruppen.KulturGruppe)
        Public NurBebucht As Boolean
        Public Function Filter(Item As Object) As Boolean
            Dim Z As Integer
            Dim V = TryCast(Item, VMSchlag)
            If V Is Nothing Then
                Return False
            Else
                If V.Daten.SchlagNr = 24 Or V.Daten.SchlagNr = 707 Then
                    Z = 0
                End If
                ' Before any crop group is set, no plot is shown.
                If KultGruppen Is Nothing Then
                    Return False
                End If
                ' Plots of farms that are not selected are always hidden.
                If Betriebe.Contains(V.Daten.Betrieb) Then
                    If V.Daten.SatzListe Is Nothing OrElse V.Daten.SatzListe.Count = 0 Then
                        If KultGruppen.Contains(V.Daten.Hauptkultur.Kulturgruppe) Then
                            ' For plots without sets under NurBebucht, only plots whose
                            ' AlleGewählt is True stay visible; a partly selected state hides them
                            ' too.
                            Return If(Not NurBebucht, True, Not V.AlleGewählt = False)

                        End If
                    Else
                        ' A container main crop in an active group shows the whole plot; under
                        ' NurBebucht a partly selected plot also stays visible.
                        If V.Daten.Hauptkultur.IstContainer AndAlso KultGruppen.Contains(V.Daten.Hauptkultur?.Kulturgruppe) Then

                            Return If(Not NurBebucht, True, If(V.AlleGewählt Is Nothing, True, V.AlleGewählt))
                        End If

                        ' Otherwise the first active set whose crop group is active makes the plot
                        ' visible, after its set rows have been filtered by the same NurBebucht
                        ' rule.
                        For Each S As Datenmodel.GrundDaten.Saetze.Satz In V.Daten.SatzListe
                            If S.Aktiv AndAlso KultGruppen.Contains(S.Kultur.Kulturgruppe) Then

                                V.SätzeFiltern(NurBebucht)
                                Dim SätzeGewählt As Boolean
                                If V.AnzahlGewählteSätze > 0 Then
                                    SätzeGewählt = True
                                End If
                                ' Under NurBebucht a plot with any chosen set stays; without
                                ' chosen sets it stays only when it is partly or fully selected.
                                Return If(Not NurBebucht, True, If(Not SätzeGewählt, If(V.AlleGewählt Is Nothing, True, V.AlleGewählt), True))

                            End If
                        Next
                    End If
                End If
                Return False
            End If
        End Function

    End Class
    ''' <summary>
    ''' Passes only displayed templates of exactly this year whose crop group is the same object as
    ''' the chosen one.
    ''' </summary>
    Public Class VorlagenFilter
        Public Jahr As Integer
        Public KulturGruppe As Datenmodel.GrundDaten.KulturGruppen.KulturGruppe

        Public Function Filter(Item As Object) As Boolean
            Dim V = TryCast(Item, Datenmodel.Buchen.Vorlagen.Vorlage)
            If V Is Nothing Then
                Return False
            Else
                If Not V.Jahr = Jahr Then
                    Return False
                End If
                If Not V.Kultur Is KulturGruppe Then
                    Return False
                End If
                Return V.Anzeigen
            End If
        End Function

    End Class

    ''' <summary>
    ''' Returns the first crop of the first active group; when groups are active, that group has to
    ''' own at least one crop, because First accepts no empty result.
    ''' </summary>
    Public ReadOnly Property ErsteKultur As Datenmodel.GrundDaten.Kulturen.Kultur
        Get
            If AktiveKulturGruppen.Count = 0 Then
                Return Nothing
            Else
                Return DModell.Grunddaten.Kulturen.KulturListe.Values.First(Function(K) K.Kulturgruppe Is AktiveKulturGruppen(0))
            End If
        End Get
    End Property

    Dim _AktuelleKultur As VMKulturwahl
    ''' <summary>
    ''' In single-selection mode, choosing a crop resets the EC catalog, templates, active groups,
    ''' plot selection and the capture preset. In multi-selection mode only the value is stored.
    ''' </summary>
    Public Property AktuelleKultur() As VMKulturwahl
        Get
            Return _AktuelleKultur
        End Get
        Set
            _AktuelleKultur = Value

            If Not MultiWahl Then
                ' Einzelwahl


                ZeigeEC = True

                If ZeigeEC Then
                    ' The EC catalog comes from the group's ECGruppe and falls back to 150 when
                    ' that is 0; category key "O" turns on the fruit rule in EcCodeFilter.
                    ECFilter.Katalog = If(Value.KulturGruppe.ECGruppe = 0, 150, Value.KulturGruppe.ECGruppe)
                    ECFilter.IstObst = (Value.KulturGruppe.KulturKategorie.Key = "O")
                    FiltereEC()
                End If

                If IstNeuBuchung Then
                    ' New bookings clear the growth stage because the allowed codes just changed;
                    ' edits keep the stored value.
                    EC = ""
                End If
                OnPropertyChanged("ZeigeEC")
                ' Clearing the template deselects all visible plots and recomputes the area.
                AktuelleVorlage = Nothing

                ' The shared list is refilled in place, so the plot filter and every plot row see
                ' only the new group.
                AktiveKulturGruppen.Clear()
                AktiveKulturGruppen.Add(Value.KulturGruppe)
                SchlägeFilter.KultGruppen = AktiveKulturGruppen
                SchlagFilterAnwenden()

                ShowMultiWahl = True
                OnPropertyChanged("ShowMultiWahl")
                VorlagenPrüfung()
                OnPropertyChanged("EC")

                ' Visible plots are explicitly deselected after the filter change, so rows of the
                ' new crop start empty.
                For Each S As VMSchlag In SchlagView
                    S.AlleGewählt = False

                Next

                Dim Kulturbestimmer As Datenmodel.GrundDaten.Kulturen.Kultur = Nothing
                If AktiveKulturGruppen.Count > 0 Then
                    ' Prefers a displayed crop of the group and falls back to any crop of the
                    ' group; the detail model gets Nothing if the group has none.
                    Kulturbestimmer = DModell.Grunddaten.Kulturen.KulturListe.Values.FirstOrDefault(Function(K) K.Anzeigen AndAlso K.Kulturgruppe Is AktiveKulturGruppen(0))

                    If Kulturbestimmer Is Nothing Then
                        Kulturbestimmer = DModell.Grunddaten.Kulturen.KulturListe.Values.FirstOrDefault(Function(K) K.Kulturgruppe Is AktiveKulturGruppen(0))
                    End If
                End If
                If Detail IsNot Nothing Then
                    Detail.GewählteKulturGruppen(AktiveKulturGruppen, Kulturbestimmer)
                End If

                ErfassungsvorlagenEintragen()

            End If
        End Set
    End Property

    ''' <summary>
    ''' Loads the capture preset for the crop group and booking area. It sets machine filter flags,
    ''' and for new bookings also the default machine, staff, spraying values and helper wage;
    ''' without a preset all three flags are turned off and new bookings lose those defaults.
    ''' </summary>
    Private Sub ErfassungsvorlagenEintragen()
        Dim Vorl = DModell.GetErfassungsOption(_AktuelleKultur.KulturGruppe, DModell.Stammdaten.Einsatzbereich.GetElement(Bereich))
        ZeigeTempMaschinen = False
        If Vorl IsNot Nothing Then
            MaschinenFilter.ShowDienstleister = Vorl.Dienstleister
            MaschinenFilter.ShowEntfällt = Vorl.Entfaellt
            MaschinenFilter.ShowHandarbeit = Vorl.Handarbeiten
            ZeigeTempMaschinen = Vorl.KombiErstellen

            If IstNeuBuchung Then
                ' Setting the machine runs the AktuelleMaschine setter, which for new bookings may
                ' also fill Dauer and Taetigkeit from the combination.
                AktuelleMaschine = Vorl.MaschinenKombi
                AktuellerMitarbeiter = Vorl.Mitarbeiter
                If Bereich = Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz Then
                    Dim PS = TryCast(Detail, vmPS)
                    If PS IsNot Nothing Then
                        ' Preset speed and water amount are taken only when above 0, so a preset
                        ' with 0 keeps the detail model's current values.
                        If Vorl.Geschwindigkeit > 0 Then
                            PS.FahrGeschwindigkeit = Vorl.Geschwindigkeit
                        End If
                        If Vorl.Wassermenge > 0 Then
                            PS.BruehMenge = Vorl.Wassermenge

                        End If
                        PS.OnPropertyChanged("PSRaDaten")
                    End If
                End If
            End If

            ZeigeHelferstunden = Vorl.Helferstunden

            If IstNeuBuchung Then


                ' The helper wage is preset only when helper hours are shown and the setting holds
                ' a wage above 0.
                If ZeigeHelferstunden AndAlso IstNeuBuchung AndAlso DModell.AktuelleSettings.HelferLohn > 0 Then
                    HelferLohn = DModell.AktuelleSettings.HelferLohn
                Else
                    HelferLohn = Nothing
                End If
            End If

            OnPropertyChanged("ZeigeHelferstunden")
        Else
            MaschinenFilter.ShowDienstleister = False
            MaschinenFilter.ShowEntfällt = False
            MaschinenFilter.ShowHandarbeit = False
            If IstNeuBuchung Then
                HelferLohn = Nothing
                AktuelleMaschine = Nothing
                AktuellerMitarbeiter = Nothing
            End If
        End If
        OnPropertyChanged("AktuelleMaschine")
        OnPropertyChanged("AktuellerMitarbeiter")
        OnPropertyChanged("ZeigeTempMaschinen")
        ' Runs after the preset machine is set, so for new bookings FiltereMaschinen can replace
        ' it when exactly one machine is visible or exactly one matches the area.
        FiltereMaschinen()
    End Sub

    Private ECFilter As EcCodeFilter = New EcCodeFilter
    ''' <summary>
    ''' Filled by FiltereEC and passed to the EC check in Item as the list of accepted codes.
    ''' </summary>
    Private ErlaubteECcodes As List(Of Integer) = New List(Of Integer)

    ''' <summary>
    ''' Reapplies the catalog filter and collects the EC value of every code that passes, in view
    ''' order.
    ''' </summary>
    Private Sub FiltereEC()
        ECView.Filter = New Predicate(Of Object)(AddressOf ECFilter.Filter)
        ErlaubteECcodes.Clear()
        For Each Code As Datenmodel.Stammdaten.BBCHCodes.BBCHcode In ECView
            ErlaubteECcodes.Add(Code.EC)
        Next
    End Sub

    Public Property ECView As ListCollectionView = New ListCollectionView(DModell.Stammdaten.BBCHcode.GetList)
    Public Property VorlagenView As ListCollectionView

    ''' <summary>
    ''' Points the template filter at the current crop group and refilters; HatVorlagen is only
    ''' recomputed for new bookings, so edits keep its earlier value.
    ''' </summary>
    Private Sub VorlagenPrüfung()
        If _AktuelleKultur IsNot Nothing Then
            VorlageFilter.KulturGruppe = _AktuelleKultur.KulturGruppe
        End If
        VorlagenView.Filter = New Predicate(Of Object)(AddressOf VorlageFilter.Filter)
        If IstNeuBuchung Then
            HatVorlagen = VorlagenView.Count > 0
        End If
        OnPropertyChanged("HatVorlagen")
    End Sub

    Public Property ZeigeNurGebucht As Boolean

    Dim _NurGewaehlteSchlaege As Boolean
    ''' <summary>
    ''' Switches the plot filter into NurBebucht mode, so only selected plots (and set rows) remain
    ''' visible, and refilters at once.
    ''' </summary>
    Public Property NurGewaehlteSchlaege As Boolean
        Get
            Return _NurGewaehlteSchlaege
        End Get
        Set(value As Boolean)
            _NurGewaehlteSchlaege = value
            SchlägeFilter.NurBebucht = value
            SchlagFilterAnwenden()
        End Set
    End Property

    Public Property HatVorlagen As Boolean

    ''' <summary>
    ''' Keeps AktiveKulturGruppen in step with a crop-group checkbox: a True tick adds the group
    ''' once, a False tick removes it, and an undecided (Nothing) state changes nothing.
    ''' </summary>
    Friend Sub KulturwahlGeändert(value As Datenmodel.GrundDaten.KulturGruppen.KulturGruppe, Aktiv As Boolean?)
        If Aktiv.HasValue Then
            If Aktiv Then
                If Not AktiveKulturGruppen.Contains(value) Then
                    AktiveKulturGruppen.Add(value)
                End If
            Else
                AktiveKulturGruppen.Remove(value)
            End If
            SchlägeFilter.KultGruppen = AktiveKulturGruppen
            Dim Kulturbestimmer As Datenmodel.GrundDaten.Kulturen.Kultur = Nothing
            If AktiveKulturGruppen.Count > 0 Then
                ' Uses the first crop of the first active group, so that group has to own at least
                ' one crop.
                Kulturbestimmer = DModell.Grunddaten.Kulturen.KulturListe.Values.First(Function(K) K.Kulturgruppe Is AktiveKulturGruppen(0))
            End If
            If Detail IsNot Nothing Then
                Detail.GewählteKulturGruppen(AktiveKulturGruppen, Kulturbestimmer)
            End If
            ' The detail model is updated before the plot filter is reapplied.
            SchlagFilterAnwenden()
        End If
    End Sub

    Dim _MultiWahl As Boolean
    Public AktiveKulturGruppen As List(Of Datenmodel.GrundDaten.KulturGruppen.KulturGruppe) = New List(Of Datenmodel.GrundDaten.KulturGruppen.KulturGruppe)
    ''' <summary>
    ''' Switches between single and multiple crop-group selection. Every choice gets its checkbox
    ''' shown or hidden.
    ''' </summary>
    Public Property MultiWahl As Boolean
        Get
            Return _MultiWahl
        End Get
        Set(value As Boolean)
            _MultiWahl = value
            For Each KW In KulturListe
                KW.ShowWahlBox = value
                ' In multi mode the current crop cannot be unticked and shows an undecided state;
                ' back in single mode it becomes selectable again.
                If KW Is AktuelleKultur Then
                    If value Then
                        KW.IstWählbar = False
                        KW.Gewählt = Nothing
                    Else
                        KW.IstWählbar = True
                    End If
                Else
                    ' With Wassergabe every other crop group is preselected; otherwise they are
                    ' cleared.
                    If Me.Bereich = Datenmodel.Buchen.BuchungsBereich.Wassergabe Then
                        KW.Gewählt = True
                    Else
                        KW.Gewählt = False
                    End If
                End If
            Next
        End Set
    End Property

    Public Property KulturListe As ObjectModel.ObservableCollection(Of VMKulturwahl) = New ObjectModel.ObservableCollection(Of VMKulturwahl)
    Public Property KulturView As ListCollectionView = New ListCollectionView(KulturListe)
    Public Property BetriebsView As ListCollectionView
    ''' <summary>
    ''' Most branches compare this Integer, not Daten.Bereich, with BuchungsBereich values, while
    ''' Daten.Bereich picks the detail model, so both should name the same area.
    ''' </summary>
    Public Property Bereich As Integer
    Public Property BuchungBereich As Datenmodel.Buchen.BuchungsBereich

    ''' <summary>
    ''' Validation hook for bindings: each known column sets its b-flag and returns an error text,
    ''' or an empty one when valid. Every call raises DatenOK so the save state follows the last
    ''' check.
    ''' </summary>
    Default Public ReadOnly Property Item(columnName As String) As String Implements ComponentModel.IDataErrorInfo.Item
        Get
            Dim Fehler As String = ""
            Select Case columnName
                Case "UhrZeit"
                    Debug.WriteLine(UhrZeit)
                Case "AktuelleKultur"
                    If AktuelleKultur Is Nothing Then
                        Fehler = "Kultur wählen"
                    End If
                ' An area of exactly 0 means no plot is selected.
                Case "EinsatzFläche"
                    If EinsatzFläche = 0 Then
                        Fehler = "Schlag wählen"
                        bFläche = False
                    Else
                        bFläche = True
                    End If
                Case "AktuelleMaschine"
                    ' The machine check also decides whether costs go to a contractor; it reads
                    ' the booking's stored combination, which is what AktuelleMaschine returns.
                    bMaKombi = Prüfen.ObjektCheck(AktuelleMaschine, Fehler)
                    If bMaKombi Then
                        If Daten.MaschinenKombi.Dienstleister Then
                            AbrechnungDienstleister = True
                        Else
                            AbrechnungDienstleister = False
                        End If
                        bMaKombi = True
                        OnPropertyChanged("AbrechnungDienstleister")
                    End If
                Case "AktuellerMitarbeiter"
                    bMA = Prüfen.ObjektCheck(AktuellerMitarbeiter, Fehler)
                Case "Dauer"
                    ' Duration is only checked where it is shown (modes 0, 10 and 20); contractor
                    ' bookings depend on the cost-capture setting, others on the time-capture
                    ' setting.
                    If ZeigeDauer Then
                        If AbrechnungDienstleister Then
                            bDauer = If(DModell.AktuelleSettings.KostenErfassen, Prüfen.WertCheck(Dauer, Fehler, 0, True, False, Nothing, Nothing), True)
                        Else
                            bDauer = If(DModell.AktuelleSettings.ZeitErfassen, Prüfen.WertCheck(Dauer, Fehler, 0, True, False, Nothing, Nothing), True)
                        End If
                    Else
                        bDauer = True
                    End If
                Case "EC"
                    ' EC is validated for Pflanzenschutz even without ECPflicht, but DatenOK reads bEC
                    ' only when ECPflicht and ZeigeEC are both set.
                    If (DModell.AktuelleSettings.ECPflicht AndAlso ZeigeEC) OrElse Me.Bereich = Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz Then
                        bEC = Prüfen.WertCheck(EC, Fehler, 1, False, False, Nothing, ErlaubteECcodes)
                    Else
                        bEC = True
                    End If
                Case "Taetigkeit"
                    bArg = Prüfen.ObjektCheck(Taetigkeit, Fehler)
            End Select
            OnPropertyChanged("DatenOK")
            Return Fehler
        End Get
    End Property

    ''' <summary>
    ''' No object-level error is ever reported; all messages come per column.
    ''' </summary>
    Public ReadOnly Property [Error] As String Implements ComponentModel.IDataErrorInfo.Error
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Same checking as Item but keyed by the data model's property names. Staff is only required
    ''' where the staff field is shown, i.e. outside mode 2.
    ''' </summary>
    Public Function ItemCheck(columnName As String) As String
        Dim Fehler As String = ""
        Select Case columnName
            Case "Mitarbeiter"
                If ZeigeMitarbeiter Then
                    bMA = Prüfen.ObjektCheck(Daten.Mitarbeiter, Fehler)
                Else
                    bMA = True
                End If
            Case "MaschinenKombi"
                bMaKombi = Prüfen.ObjektCheck(Daten.MaschinenKombi, Fehler)
                If bMaKombi Then
                    If Daten.MaschinenKombi.Dienstleister Then
                        AbrechnungDienstleister = True
                    Else
                        AbrechnungDienstleister = False
                    End If
                    bMaKombi = True
                    OnPropertyChanged("AbrechnungDienstleister")
                End If
            Case "Datum"
        End Select
        OnPropertyChanged("DatenOK")
        Return Fehler
    End Function

    ''' <summary>
    ''' Combines the b-flags into the save check. There are three cases: reduced bookings, bookings
    ''' with an open new set, and normal bookings.
    ''' </summary>
    Public ReadOnly Property DatenOK As Boolean
        Get
            ' This branch is reached only for NminWert and SonstigeKosten, which always create a Detail
            ' before setting ReduzierteBasisdaten.
            If ReduzierteBasisdaten Then
                Return bFläche And Detail.DatenOK()
            ElseIf NeuerSatz IsNot Nothing Then
                ' With an open new set, the set, staff, machine, area, EC and detail model must
                ' all be valid, and duration too when time capture is on; Detail must exist here.
                Return NeuerSatz.DatenOK And bMA And bMaKombi And bFläche And If(DModell.AktuelleSettings.ZeitErfassen, bDauer, True) And ECok() And Detail.DatenOK()
            Else
                ' For normal bookings staff is required only in mode 0, a machine in every mode
                ' but 2, and duration only in mode 0 with time capture on. Example: in mode 2 with
                ' area and EC valid, missing staff and machine still give True.
                Return If(AktuellerModus = 0, bMA, True) And (AktuellerModus = 2 OrElse bMaKombi) And bFläche And (AktuellerModus > 0 OrElse If(DModell.AktuelleSettings.ZeitErfassen, bDauer, True)) And ECok() And (Detail Is Nothing OrElse Detail.DatenOK())
            End If
        End Get
    End Property

    ''' <summary>
    ''' Growth stage only blocks saving when it is shown and the EC setting requires it.
    ''' </summary>
    Private Function ECok() As Boolean
        If ZeigeEC AndAlso DModell.AktuelleSettings.ECPflicht Then
            Return bEC
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Creates the machine and staff views before any booking data exists; a failure is shown with
    ''' this method's context.
    ''' </summary>
    Private Sub BasisbereichEinrichten()
        Try
            MaschinenView = New ListCollectionView(DModell.Grunddaten.MaschinenKombinationen.MaschinenKombiListe.DataCollection)
            MitarbeiterView = New ListCollectionView(DModell.Grunddaten.Mitarbeiter.MitarbeiterListe.DataCollection)
            MaFilter = New MitarbeiterFilter
        Catch ex As Exception
            Datenmodel.Print.FehlerWindow(ex, "DatenErfassen -> VMBuchen -> BasisbereichEinrichten", 351, False, Nothing)
        End Try
    End Sub

    Public Property DauerÄnderbar As Boolean = True
    Public Property DatumÄnderbar As Boolean = True

    ''' <summary>
    ''' Reassigning the predicate makes the staff view apply the current MaFilter settings again.
    ''' </summary>
    Private Sub FilterMitarbeiter()
        MitarbeiterView.Filter = New Predicate(Of Object)(AddressOf MaFilter.Filter)
    End Sub

    ''' <summary>
    ''' Forwards the detail model's request to this view model's listeners.
    ''' </summary>
    Private Sub _Detail_DatenVerwalten(Bereich As Datenmodel.Buchen.BuchungsBereich) Handles _Detail.DatenVerwalten
        RaiseEvent DatenVerwalten(Bereich)
    End Sub

    Friend Sub OnDatenVerwalten(Bereich As Datenmodel.Buchen.BuchungsBereich)
        RaiseEvent DatenVerwalten(Bereich)
    End Sub

    ''' <summary>
    ''' Lets other parts of the form ask listeners to show the hand-work view.
    ''' </summary>
    Friend Sub OnShowHand()
        RaiseEvent ShowHandArbeit()
    End Sub

    ''' <summary>
    ''' Stored directly on the booking; the setter updates the detail model and the contractor flag
    ''' and, for new bookings with a normal combination, also fills defaults.
    ''' </summary>
    Public Property AktuelleMaschine As Datenmodel.GrundDaten.MaschinenKombinationen.MaschinenKombi
        Get
            Return Daten.MaschinenKombi
        End Get
        Set(value As Datenmodel.GrundDaten.MaschinenKombinationen.MaschinenKombi)
            Daten.MaschinenKombi = value
            If Detail IsNot Nothing Then
                Detail.MaschinenKombi(value)
            End If
            If value IsNot Nothing Then
                ' Contractor combinations bill as contractor; temporary combinations
                ' (KombiErstellen) do not and take no defaults.
                If value.Dienstleister Then
                    AbrechnungDienstleister = True
                ElseIf value.KombiErstellen Then
                    AbrechnungDienstleister = False
                Else
                    AbrechnungDienstleister = False
                    ' For new bookings the contractor cost is cleared, and Dauer takes the
                    ' combination's standard time, e.g. 1.5 gives Dauer 1.5, while 0 or less
                    ' clears it.
                    If IstNeuBuchung Then
                        Daten.KostenLU = Nothing
                        If value.Standardzeit > 0 Then
                            Dauer = value.Standardzeit
                        Else
                            Dauer = Nothing
                        End If
                        If value.Standardtaetigkeit IsNot Nothing Then
                            Taetigkeit = value.Standardtaetigkeit
                        End If
                        Sprühprogramme()
                    End If
                End If
            End If
            ' Change notices go out even for Nothing, when the contractor flag keeps its previous
            ' value.
            OnPropertyChanged("AbrechnungDienstleister")
            OnPropertyChanged("Dauer")
            OnPropertyChanged("Taetigkeit")
        End Set
    End Property

    ''' <summary>
    ''' With SmartSpray in Pflanzenschutz, finds the sprayer of the current combination and limits
    ''' every spray programme list to it. Only in mode 1 is a sprayer searched; in other modes the
    ''' key stays Nothing, SpruehprogrammFilter passes nothing and every list is empty.
    ''' </summary>
    Public Sub Sprühprogramme()
        If DModell.ProgrammConfig.SmartSpray AndAlso Bereich = Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz Then
            If AktuelleMaschine Is Nothing Then Exit Sub
            Try
                SProgammFilter.Spruehgeraet = Nothing

                SpruehGeraetID = Nothing
                Dim PS As vmPS
                If AktuellerModus = 1 Then
                    ' A machine counts when its type Id is 6 and at least one displayed programme
                    ' refers to its SmartKey; when several qualify, the last one in the list wins.
                    For Each M In AktuelleMaschine.MaschinenEinsatzListe
                        If M.Maschine?.MaschinenTyp?.Id = 6 Then 'Spritzen
                            Dim SP = From SP1 In DModell.Grunddaten.SpruehProgramme.ProgrammListe.Values Where SP1.MaschinenID = M.Maschine.SmartKey AndAlso SP1.Anzeigen

                            If SP.Count > 0 Then
                                SProgammFilter.Spruehgeraet = M.Maschine.SmartKey
                                SpruehGeraetID = M.Maschine.SmartKey
                            End If
                        End If
                    Next
                End If
                For Each S As VMSchlag In SchlagView
                    For Each SO In S.Sorten
                        ' Each set row's own view gets the same predicate, and HatProgramm records
                        ' whether anything is left.
                        SO.SprühPrgView.Filter = New Predicate(Of Object)(AddressOf SProgammFilter.Filter)
                        SO.HatProgramm = SO.SprühPrgView.Count > 0

                    Next
                Next

                ' The detail model is used as a vmPS here, which fits because the Daten setter
                ' creates a vmPS for Pflanzenschutz.
                PS = Detail
                PS.SprühprogrammView.Filter = New Predicate(Of Object)(AddressOf SProgammFilter.Filter)
                PS.ZeigeProgramm = PS.SprühprogrammView.Count > 0
                ' When programmes exist the first one becomes current and the nozzle section is
                ' hidden.
                If PS.SprühprogrammView.Count > 0 Then
                    PS.AktuellesSprühprogramm = PS.SprühprogrammView(0)
                    PS.ZeigeDüsen = False
                    PS.OnPropertyChanged("ZeigeDüsen")
                End If

            Catch ex As Exception

            End Try
        End If

    End Sub

    Public Property SpruehGeraetID As Guid?
    ''' <summary>
    ''' When the detail model raises Programm, its value is copied to every set row that has
    ''' programmes; rows without any keep theirs.
    ''' </summary>
    Private Sub _Detail_Programm(value As Object) Handles _Detail.Programm
        For Each S As VMSchlag In SchlagView
            For Each SO In S.Sorten
                If SO.HatProgramm Then
                    SO.SprühProgramm = value
                End If
            Next
        Next

    End Sub

    Private MaFilter As MitarbeiterFilter = New MitarbeiterFilter
    ''' <summary>
    ''' Stored on the booking, then passed to the detail model so it can apply the work step.
    ''' </summary>
    Public Property Taetigkeit As Datenmodel.GrundDaten.Arbeitsgaenge.Arbeitsgang
        Get
            Return Daten.Taetigkeit
        End Get
        Set(value As Datenmodel.GrundDaten.Arbeitsgaenge.Arbeitsgang)
            Daten.Taetigkeit = Value
            OnPropertyChanged("Taetigkeit")
            Detail?.TaetigkeitAnwenden(value)
        End Set
    End Property
    ''' <summary>
    ''' The setter raises no change notice; callers such as AktuellerModus and
    ''' ErfassungsvorlagenEintragen raise it themselves.
    ''' </summary>
    Public Property AktuellerMitarbeiter As Datenmodel.GrundDaten.Mitarbeitende.Mitarbeiter
        Get
            Return Daten.Mitarbeiter
        End Get
        Set(value As Datenmodel.GrundDaten.Mitarbeitende.Mitarbeiter)
            Daten.Mitarbeiter = Value

        End Set
    End Property


    ''' <summary>
    ''' Starts at the moment the view model is created, so a new booking defaults to the current
    ''' date and time.
    ''' </summary>
    Public Property _Datum As Date? = Now
    Public Property Datum As Date?
        Get
            Return _Datum
        End Get
        Set
            _Datum = Value

            ' Writing the stored time text back through UhrZeit moves it onto the new date, so
            ' changing the date keeps the time of day, e.g. "7:30" leaves the new date at 07:30.
            UhrZeit = _UhrZeit

            If Detail IsNot Nothing Then
                Detail.BuchungsDatum(_Datum)
            End If
        End Set
    End Property
    Dim _UhrZeit As String
    Public Property UhrZeit As String
        Get
            ' With no time text yet, the text is taken from Datum in "H:mm" form, so 07:05 becomes
            ' "7:05"; Datum must have a value.
            If String.IsNullOrWhiteSpace(_UhrZeit) Then
                _UhrZeit = Datum.Value.ToString("H:mm")
            End If
            Return _UhrZeit
        End Get
        Set(value As String)
            _UhrZeit = Value
            If String.IsNullOrWhiteSpace(_UhrZeit) Then Exit Property
            ' "H:MM" text resets the date to midnight and adds the hours and minutes; only the
            ' first two parts are used, so "7:30:15" gives 07:30. Hours above 23 carry into the
            ' next day, so "25:00" gives 01:00 on the following day.
            If _UhrZeit.Contains(":") Then
                Dim ZL() = _UhrZeit.Split(":")
                If IsNumeric(ZL(0)) AndAlso IsNumeric(ZL(1)) Then

                    _Datum = _Datum.Value.Date
                    _Datum = _Datum.Value.AddHours(ZL(0))
                    _Datum = _Datum.Value.AddMinutes(ZL(1))


                End If

            Else
                ' Four digits are read as HHMM, e.g. "0730" sets 07:30 and rewrites the text as
                ' "07:30"; any other text is stored but leaves the date unchanged.
                If _UhrZeit.Length = 4 AndAlso IsNumeric(_UhrZeit) Then


                    Dim Std = _UhrZeit.Substring(0, 2)
                    Dim Min = _UhrZeit.Substring(2, 2)
                    _Datum = _Datum.Value.Date
                    _Datum = _Datum.Value.AddHours(Std)
                    _Datum = _Datum.Value.AddMinutes(Min)
                    _UhrZeit = Std & ":" & Min
                    OnPropertyChanged("UhrZeit")

                End If

            End If
        End Set
    End Property

    Public Property HelferLohn As Double?
        Get
            Return Daten.HelferLohn
        End Get
        Set(value As Double?)
            Daten.HelferLohn = Value
            OnPropertyChanged("HelferLohn")
        End Set
    End Property
    ''' <summary>
    ''' Accepts dates from two years before the current year up to the current year, except the
    ''' first half of the earliest year. With current year Y, July of Y-2 passes, while May of Y-2
    ''' or any date in Y+1 asks for confirmation, with No as the default button.
    ''' </summary>
    Public Function OnDatumPrüfen() As Boolean
        If Datum.Value.Year <= DModell.AktuellesJahr AndAlso Datum.Value.Year >= DModell.AktuellesJahr - 2 AndAlso Not (Datum.Value.Year < DModell.AktuellesJahr - 1 AndAlso Datum.Value.Month <= 6) Then
            Return True
        Else
            Return MsgBox("Das Buchungsdatum stimmt nicht mit dem Erntejahr überein. Die Buchung liegt ausserhalb des regulären Buchungszeitraum!" & vbNewLine & vbNewLine & "Wollen Sie trotzdem buchen?", vbYesNo + vbExclamation + MsgBoxStyle.DefaultButton2, "ProFlura") = MsgBoxResult.Yes
        End If
    End Function

    Public Property ZeigeWitterung As Boolean
    Public Property ZeigeTempMaschinen As Boolean
    Public Property ZeigeHelferstunden As Boolean
    Public ReadOnly Property ZeigeMitarbeiter As Boolean
        Get
            ' Staff is hidden only in planning mode 2.
            Return AktuellerModus <> 2
        End Get
    End Property
    Public Property ZeigeDatumMitUhrzeit As Boolean
    Public ReadOnly Property ZeigeDauer As Boolean
        Get
            ' Duration is entered only when work is documented: mode 0 and the two booking modes
            ' 10 and 20.
            Return AktuellerModus = 0 OrElse AktuellerModus = 10 OrElse AktuellerModus = 20
        End Get
    End Property
    Public Property ZeigeEC As Boolean
    ''' <summary>
    ''' Validation flags written by Item and ItemCheck and read by DatenOK; they start False, so
    ''' DatenOK stays False until the relevant checks have run.
    ''' </summary>
    Private bMA As Boolean
    Private bMaKombi As Boolean
    Private bFläche As Boolean
    Private bDauer As Boolean
    Private bEC As Boolean
    Private bArg As Boolean
#Region "Basisbereich"
    Public Property HaBezugBasis As Boolean = True
    Public Property MitarbeiterModus As Integer
    Public Property AbrechnungDienstleister As Boolean

    Public Property MitarbeiterView As ListCollectionView

    Public Property WitterungsListe As List(Of Object)
    Public Property AktuelleWitterung As Object

    ''' <summary>
    ''' Blank text is reported as Nothing and other text is trimmed; the setter stores the raw value
    ''' and tells the detail model the growth stage changed.
    ''' </summary>
    Public Property EC As String
        Get
            If String.IsNullOrWhiteSpace(Daten.EC) Then
                Return Nothing
            Else
                Return Daten.EC.Trim
            End If
        End Get
        Set(value As String)
            Daten.EC = Value
            Detail?.OnBBCHchanged()
            OnPropertyChanged("EC")
        End Set
    End Property

    Dim _Dauer As Double?
    Public Property Dauer As Double?
        Get
            ' Reads are rounded to four decimals, e.g. 1.234567 gives 1.2346, while the stored
            ' value keeps full precision.
            If _Dauer IsNot Nothing Then
                Return Math.Round(_Dauer.Value, 4)
            End If
            Return Nothing
        End Get
        Set(value As Double?)
            _Dauer = Value

        End Set
    End Property

    Public Property Zeitzuteilung As Datenmodel.Buchen.ZeitZuteilungAutodokumentation
        Get
            ' Without a TrackingSequenz, reads fall back to GesamtzeitAnteilig, but the setter and
            ' AutoDokDauer both need one.
            If Daten.TrackingSequenz IsNot Nothing Then
                Return Daten.TrackingSequenz.ZeitZuteilung
            Else
                Return Datenmodel.Buchen.ZeitZuteilungAutodokumentation.GesamtzeitAnteilig
            End If

        End Get
        Set(value As Datenmodel.Buchen.ZeitZuteilungAutodokumentation)

            ' Writes into the tracking sequence, so one must exist when the value is changed.
            Daten.TrackingSequenz.ZeitZuteilung = value
            OnPropertyChanged("Zeitzuteilung")

            Exit Property

        End Set
    End Property
    ''' <summary>
    ''' Its Erfassungsmodus, reference combination and Show flags are set by the Daten setter,
    ''' ErfassungsvorlagenEintragen, OnMachinenKomi and FiltereMaschinen.
    ''' </summary>
    Private MaschinenFilter As MaschinensatzFilter = New MaschinensatzFilter
    Public Property MaschinenView As ListCollectionView

#End Region

    Public Property XMLAutragsdaten As XmlAuftrag.AuftragsContainer

    Public ReadOnly Property IstXmlAuftrag As Boolean
        Get
            Return (XMLAutragsdaten IsNot Nothing)
        End Get
    End Property


    ''' <summary>
    ''' Snapshot of the status when Daten was assigned; AktuellerModus changes Daten.Status later,
    ''' so the mode list is built from this value.
    ''' </summary>
    Public StatusBeiEditBeginn As Integer


    ''' <summary>
    ''' Fills ModusListe with the modes this booking may switch to, or hides the mode header. New
    ''' bookings get 0 and 1, plus 2 for Pflanzenschutz, Mineraldüngung and Wirtschaftsdünger;
    ''' orders offer 1 and 10, plans offer 2, 21 and 20.
    ''' </summary>
    Private Sub AuftragsKopfEinrichten()
        StatusBeiEditBeginn = Daten.Status
        If Me.Bereich = Datenmodel.Buchen.BuchungsBereich.SonstigeKosten Or Me.Bereich = Datenmodel.Buchen.BuchungsBereich.NminWert Then
            ZeigeKopf = False
        Else

            ' Status above 2, and SonstigeKosten or NminWert, show no mode header.
            If Daten.Status > 2 Then
                ZeigeKopf = False

            ElseIf IstNeuBuchung Then

                ModusListe.Add(0, "Maßnahme dokumentieren")
                ModusListe.Add(1, "Auftrag erteilen")
                If Me.Bereich = Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz Or Me.Bereich = Datenmodel.Buchen.BuchungsBereich.Mineraldüngung Or Me.Bereich = Datenmodel.Buchen.BuchungsBereich.Wirtschaftsdünger Then
                    ModusListe.Add(2, "Planung erstellen")
                End If
                Exit Sub
            Else
                If StatusBeiEditBeginn = Datenmodel.Buchen.BuchungsStatus.Gebucht Then
                    ZeigeKopf = False
                ElseIf StatusBeiEditBeginn = Datenmodel.Buchen.BuchungsStatus.Auftrag Then


                    ModusListe.Add(1, "Auftrag bearbeiten")
                    ModusListe.Add(10, "Auftrag als Maßnahme buchen")

                ElseIf StatusBeiEditBeginn = Datenmodel.Buchen.BuchungsStatus.Planung Then
                    ModusListe.Add(2, "Planung bearbeiten")
                    ModusListe.Add(21, "Aus Planung Auftrag erstellen")
                    ModusListe.Add(20, "Planung als Maßnahme umsetzen")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps each mode value to its label for the mode selector; AktuellerModus holds the selected
    ''' key.
    ''' </summary>
    Public Property ModusListe As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
    'Status
    '0 In Bearbeitung History
    '1 Neuer Auftrag Gruppe1
    '10 Meldungsauftrag Gruppe 4
    '2 Planauftrag Gruppe1
    '20 Meldungsauftrag (Planauftrag) Gruppe4
    '21 Neuer Auftrag (aus Planauftrag)
    Public Property AktuellerModus As Integer
        Get
            Return Daten.Status
        End Get
        Set(value As Integer)
            ' The mode is stored as the booking status, and spray programmes are refreshed because
            ' the sprayer is only looked up in mode 1.
            Daten.Status = Value
            Sprühprogramme()
            OnPropertyChanged("AktuellerModus")
            OnPropertyChanged("VonFarbe")
            OnPropertyChanged("ZuFarbe")
            OnPropertyChanged("ZeigeAuftragName")
            OnPropertyChanged("ZeigeDauer")
            OnPropertyChanged("ZeigeMitarbeiter")
            OnPropertyChanged("ZeigeDirektDruck")
            ' Mode 10 drops a universal staff member, since in this mode the staff filter hides
            ' universal staff.
            If Value = 10 AndAlso AktuellerMitarbeiter IsNot Nothing AndAlso AktuellerMitarbeiter.Universal Then

                AktuellerMitarbeiter = Nothing
            End If
            OnPropertyChanged("AktuellerMitarbeiter")

            ' Universal staff are offered only in the two order modes 1 and 21.
            MaFilter.Universal = (Value = 1 OrElse Value = 21)

            FilterMitarbeiter()
        End Set
    End Property

    Public Property AuftragAusdrucken As Boolean
    ''' <summary>
    ''' VonFarbe and ZuFarbe form the header gradient for the mode, e.g. mode 21 runs from green to
    ''' sky blue; modes not listed return the default Color, which is fully transparent.
    ''' </summary>
    Public ReadOnly Property VonFarbe As System.Windows.Media.Color
        Get
            Select Case AktuellerModus
                Case 0
                    Return Colors.LightGoldenrodYellow
                Case 1, 10
                    Return Colors.SkyBlue
                Case 2, 20, 21
                    Return Colors.Green
            End Select
        End Get
    End Property
    Public ReadOnly Property ZuFarbe As System.Windows.Media.Color
        Get
            Select Case AktuellerModus
                Case 0, 10, 20
                    Return Colors.LightGoldenrodYellow
                Case 1, 21
                    Return Colors.SkyBlue
                Case 2
                    Return Colors.Green
            End Select
        End Get
    End Property
    Public ReadOnly Property ZeigeAuftragName As Boolean
        Get
            ' The order name is shown only in the two order modes 1 and 21.
            Return AktuellerModus = 1 Or AktuellerModus = 21
        End Get
    End Property
    Public ReadOnly Property ZeigeDirektDruck As Boolean
        Get
            ' Direct printing is offered only in those order modes and only when the setting
            ' allows it.
            Return DModell.AktuelleSettings.AuftragDirektDrucken AndAlso (AktuellerModus = 1 Or AktuellerModus = 21)
        End Get
    End Property
    Public Property Hinweis As String = ""

    Public Property ZeigeKopf As Boolean = True
    Public ReadOnly Property ZeigeVorlauefig As Boolean
        Get
            Return Daten.Status = Datenmodel.Buchen.BuchungsStatus.MitarbeiterVorlaeufig
        End Get
    End Property

    ''' <summary>
    ''' Applies the device filter, sorts by device type and name, selects the first device, and
    ''' creates the spray programme filter when SmartSpray is on.
    ''' </summary>
    Public Sub DeviceEinrichten(ZeigeKeineSchreiben As Boolean)

        Dim df = New AuftragDeviceFilter
        df.ZeigeNichtSchreiben = ZeigeKeineSchreiben
        DeviceView.Filter = New Predicate(Of Object)(AddressOf df.Filter)
        DeviceView.SortDescriptions.Add(New ComponentModel.SortDescription("GeraeteTyp", ComponentModel.ListSortDirection.Ascending))
        DeviceView.SortDescriptions.Add(New ComponentModel.SortDescription("Name", ComponentModel.ListSortDirection.Ascending))
        AktuellesDevice = DeviceView(0)
        If DModell.ProgrammConfig.SmartSpray Then
            SProgammFilter = New SpruehprogrammFilter
        End If
    End Sub

    Public Property DeviceView As ListCollectionView = New ListCollectionView(DModell.Grunddaten.Terminal.TerminalListe.DataCollection)
    Public Property AktuellesDevice As Datenmodel.GrundDaten.Terminals.Terminal

    ''' <summary>
    ''' Decides which staff appear: universal staff only when Universal is set, the booking's own
    ''' staff member otherwise always, deleted staff never, and under Pflanzenschutz only those with
    ''' PSRecht.
    ''' </summary>
    Public Class MitarbeiterFilter
        Public BrauchtPS As Boolean
        Public RefMitarbeiter As Datenmodel.GrundDaten.Mitarbeitende.Mitarbeiter
        Public Universal As Boolean

        Public Function Filter(Item As Object) As Boolean
            Dim MA = TryCast(Item, Datenmodel.GrundDaten.Mitarbeitende.Mitarbeiter)
            If MA Is Nothing Then
                Return False
            ElseIf MA.Universal And Not Universal Then
                Return False
            ElseIf RefMitarbeiter IsNot Nothing AndAlso RefMitarbeiter.Id = MA.Id Then
                Return True
            ElseIf MA.Universal AndAlso Universal Then
                Return True
            ElseIf MA.Id.ToString.Contains("-000000000001") Then
                Return False
            ElseIf MA.geloescht Then
                Return False
            ElseIf BrauchtPS Then
                Return MA.PSRecht
            Else
                Return True
            End If
        End Function
    End Class

    ''' <summary>
    ''' Decides which machine combinations appear for a booking area. Pflanzenschutz and
    ''' Mineraldüngung also accept each other's combinations through the second area.
    ''' </summary>
    Public Class MaschinensatzFilter
        Public Erfassungsmodus As Datenmodel.Buchen.BuchungsBereich
        Public RefMachKombi As Datenmodel.GrundDaten.MaschinenKombinationen.MaschinenKombi
        Public Property ShowEntfällt As Boolean
        Public Property ShowHandarbeit As Boolean
        Public Property ShowDienstleister As Boolean

        Public Function Filter(Item As Object) As Boolean
            Dim Zweitbereich As Datenmodel.Buchen.BuchungsBereich = Nothing
            If Erfassungsmodus = Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz Then
                Zweitbereich = Datenmodel.Buchen.BuchungsBereich.Mineraldüngung
            ElseIf Erfassungsmodus = Datenmodel.Buchen.BuchungsBereich.Mineraldüngung Then
                Zweitbereich = Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz
            End If
            Dim MK = TryCast(Item, Datenmodel.GrundDaten.MaschinenKombinationen.MaschinenKombi)
            If MK Is Nothing Then
                Return False
            ElseIf RefMachKombi IsNot Nothing AndAlso RefMachKombi.Id = MK.Id Then
                Return True
            ElseIf MK.IstDynamisch Then
                Return False
            ElseIf ShowEntfällt AndAlso MK.Entfaellt Then
                Return True
            ElseIf ShowHandarbeit AndAlso MK.Handarbeit Then
                Return True
            ElseIf ShowDienstleister AndAlso MK.Dienstleister Then
                Return True
            ElseIf MK.geloescht Then
                Return False
            Else
                Return MK.Einsatzbereich IsNot Nothing AndAlso (MK.Einsatzbereich.Id = Erfassungsmodus OrElse MK.Einsatzbereich.Id = Zweitbereich)
            End If
        End Function
    End Class

    ''' <summary>
    ''' Passes growth-stage codes below 100 of the chosen catalog; for fruit, codes 1 to 49 are also
    ''' excluded, while 0 stays allowed.
    ''' </summary>
    Public Class EcCodeFilter
        Public Katalog As Integer
        Public IstObst As Boolean

        Public Function Filter(Item As Object) As Boolean
            Dim Code = TryCast(Item, Datenmodel.Stammdaten.BBCHCodes.BBCHcode)
            If IstObst AndAlso Code.EC > 0 AndAlso Code.EC < 50 Then
                Return False
            ElseIf Not Code.EC < 100 Then
                Return False
            Else
                Return Code.Katalog = Katalog
            End If
        End Function
    End Class

    Private Class AuftragDeviceFilter
        Public ZeigeNichtSchreiben


        Public Function Filter(Item As Object) As Boolean
            Dim T = TryCast(Item, Datenmodel.GrundDaten.Terminals.Terminal)
            If T IsNot Nothing Then
                ' Trackingbox and TeltonikaBox terminals are never offered, and AppTracking terminals
                ' always are. Other types follow Anzeigen.
                If T.GeraeteTyp = Datenmodel.GrundDaten.GeraeteTypen.Trackingbox Then
                    Return False

                ElseIf T.GeraeteTyp = Datenmodel.GrundDaten.GeraeteTypen.TeltonikaBox Then
                    Return False

                ElseIf T.GeraeteTyp = Datenmodel.GrundDaten.GeraeteTypen.Keine Then
                    Return Not ZeigeNichtSchreiben

                ElseIf T.GeraeteTyp = Datenmodel.GrundDaten.GeraeteTypen.AppTracking Then
                    Return True
                Else
                    Return T.Anzeigen

                End If
            Else
                Return False
            End If
        End Function
    End Class

    ''' <summary>
    ''' Created in DeviceEinrichten only when SmartSpray is on, and Sprühprogramme runs only under
    ''' the same setting.
    ''' </summary>
    Friend SProgammFilter As SpruehprogrammFilter

    Class SpruehprogrammFilter
        Public Spruehgeraet As Guid?
        Function Filter(Item As Object) As Boolean
            Dim SP = TryCast(Item, Datenmodel.GrundDaten.SpruehProgramme.SpruehProgramm)
            ' Passes displayed programmes whose MaschinenID equals the chosen sprayer; with no
            ' sprayer set, nothing passes.
            Return SP IsNot Nothing AndAlso SP.Anzeigen AndAlso Spruehgeraet Is Nothing = False AndAlso SP.MaschinenID = Spruehgeraet
        End Function
    End Class

End Class
