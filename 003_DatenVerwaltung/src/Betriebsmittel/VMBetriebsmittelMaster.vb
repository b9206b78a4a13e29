' Abstract view-model base that tracks the stock of one kind of input per year and, optionally,
' per farm. It holds every stock movement as a VmWDZuAbgang row in BewegungsListe: stored receipts
' and dispatches, plus application rows taken from collective bookings. BewegungsView shows only
' the rows that BeWegFilter accepts, and BestandsWert computes opening quantity + receipts −
' dispatches − applications. Changing the farm, year or selected input first saves a pending
' opening quantity, then refilters, reloads the opening quantity and recomputes, so each edit is
' stored under the selection it was made for. Derived classes store the per-input balances through
' MittelBestand and BestandswerteClear.
Imports Datenmodel
Imports Datenmodel.Stuff
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Windows.Data
Imports ImExport.ExportExcel
Imports DatenVerwaltung.Biogas
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Betriebsmittel.BetriebsmittelJahresStartMengen
Imports Datenmodel.GrundDaten.Betriebe
Imports ProFluraPrint

Namespace Betriebsmittel
    Public MustInherit Class VMBetriebsmittelMaster
        Inherits ViewModellMaster

        Public Property Verwaltungtext As String = "Verwaltung"

        ''' <summary>
        ''' Resolved once when the instance is created, before the constructor body runs. It is the
        ''' lookup result for the farm key with number 1 and serves as the fallback evaluation farm
        ''' and as the initial farm of BeWegFilter.
        ''' </summary>
        Private DefaultBetrieb As Betrieb =
       DirectCast(DModell.Grunddaten.Betriebe.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Betrieb, 1, Nothing)), Betrieb)

        ''' <summary>
        ''' Returns the farm whose stock is evaluated and under which opening quantities are stored.
        ''' The selected AktuellerBetrieb is used only when multi-farm mode and EinzelLager are both
        ''' on; every other case returns DefaultBetrieb. Example: Mutibetrieb True and EinzelLager
        ''' False gives DefaultBetrieb.
        ''' </summary>
        Protected Function AktBetrieb() As Betrieb

            If DModell.ProgrammConfig.Mutibetrieb Then
                If EinzelLager Then Return AktuellerBetrieb

                Return DefaultBetrieb
            End If

            Return DefaultBetrieb

        End Function

        ''' <summary>
        ''' Assigning Filter again makes the ListCollectionView re-evaluate every row. BeWegFilter
        ''' does not notify the view itself, so this must be called after any of its properties
        ''' change.
        ''' </summary>
        Private Sub BewegungenFiltern()

            BewegungsView.Filter = AddressOf BeWegFilter.Filter

        End Sub

        ''' <summary>
        ''' Filter state shared by the whole view-model. The setters of AktuellerBetrieb,
        ''' AktuellesJahr, AktuellesMittel and EinzelLager update it before refiltering.
        ''' </summary>
        Private Protected BeWegFilter As New BewegungsFilter With {.Betrieb = DefaultBetrieb}

        ''' <summary>
        ''' Predicate for BewegungsView. A row passes when it belongs to the selected input and year
        ''' and, if farms are evaluated separately, to the filter's farm.
        ''' </summary>
        Public Class BewegungsFilter
            Public Property Betriebsmittel As BetriebsmittelElementMaster
            Public Property Betrieb As Betrieb
            ''' <summary>
            ''' Stays at the current year until the AktuellesJahr setter overwrites it.
            ''' </summary>
            Property Jahr As Integer = Now.Year
            Public Property BetriebAuswerten As Boolean

            Public Function Filter(item As Object) As Boolean

                ' Rows of any other type, and rows marked deleted, never pass.
                Dim be As VmWDZuAbgang = TryCast(item, VmWDZuAbgang)
                If be Is Nothing Then Return False
                If be.Geloescht Then Return False

                ' While no input is selected, nothing passes and the view stays empty.
                If Betriebsmittel Is Nothing Then Return False

                If be.Datum.Year <> Jahr Then Return False

                If be.Mittel Is Nothing Then Return False
                ' The input is matched by Id, not by object identity.
                If be.Mittel.Id <> Betriebsmittel.Id Then Return False

                ' Only in separate-farm mode. Rows without movement data pass only if their own
                ' farm is the filter farm. Transfer rows pass when the filter farm is either the
                ' receiver or the supplier, so a transfer between two farms appears for both.
                If BetriebAuswerten Then
                    If be.BewegungsDaten Is Nothing Then ' Betriebsmittelbewegungen anderer
                        If be.Betrieb IsNot Betrieb Then Return False
                    Else
                        If be.BewegungsDaten.Aufnehmer Is Betrieb Then Return True
                        If be.BewegungsDaten.Lieferant Is Betrieb Then Return True
                        Return False
                    End If
                End If

                Return True
            End Function

        End Class

        Protected MittelListe As New List(Of BetriebsmittelElementMaster)

        Public Property IstWD As Boolean


        ''' <summary>
        ''' Builds a delivery-note PDF for the given movement and opens it with the program the
        ''' shell has registered for it. The movement counts as incoming when its receiving farm is
        ''' the current farm. The row must carry BewegungsDaten, because its receiver is read
        ''' without a check.
        ''' </summary>
        Public Sub OnBelegPrint(value As VmWDZuAbgang)

            AktuelleBewegung = value

            If AktuelleBewegung IsNot Nothing Then

                Dim lieferschein As Lieferschein = New Lieferschein("Lieferschein.pdf")

                Dim IstEingang As Boolean = AktuelleBewegung.BewegungsDaten.Aufnehmer Is AktuellerBetrieb

                Dim myProcessStartInfo As ProcessStartInfo = New ProcessStartInfo With {
                    .UseShellExecute = True
                }
                ' create returns the path of the written file. UseShellExecute is needed for
                ' Process.Start to open a document rather than an executable.
                myProcessStartInfo.FileName = lieferschein.create(AktuelleBewegung.BewegungsDaten, IstEingang)

                Process.Start(myProcessStartInfo)

            End If

        End Sub
        ''' <summary>
        ''' After the user confirms, deletes the stored record, drops its row from the list and
        ''' recomputes the displayed totals for the selected input. The row must carry
        ''' BewegungsDaten, so application rows built from collective bookings cannot go through
        ''' here.
        ''' </summary>
        Public Sub OnBestandDelete(value As VmWDZuAbgang)

            AktuelleBewegung = value

            If AktuelleBewegung IsNot Nothing AndAlso Prüfen.Rückfrage(Nothing, "") Then
                AktuelleBewegung.BewegungsDaten.Delete()
                BewegungsListe.Remove(AktuelleBewegung)
                BestandsWert(AktuellesMittel, True)
            End If

        End Sub
        ''' <summary>
        ''' Creates or edits a receipt or dispatch of the selected input. Organic fertilizer (IstWD)
        ''' uses the material dialog with Biogas.vmZuAbgang, and other inputs use fwpZuAbgang with
        ''' VMZuAbgang. An existing record is edited as a clone, so cancelling leaves it untouched.
        ''' On OK the record is saved, its old row is replaced by a new wrapper that becomes
        ''' AktuelleBewegung, and the totals are recomputed.
        ''' </summary>
        Public Sub OnBestandEdit(value As VmWDZuAbgang, Neu As Boolean, ByVal IstZugang As Boolean)

            If AktuellesMittel Is Nothing Then MsgBox("Bitte zuerst Betriebsmittel wählen.",
                                                      MsgBoxStyle.Information, "ProFlura") : Return
            AktuelleBewegung = value

            If IstWD Then

                ' For an existing record, the direction comes from the data: if the current farm
                ' is the receiver, it is a receipt, whatever the caller passed.
                If Not Neu Then
                    If AktuelleBewegung Is Nothing OrElse AktuelleBewegung.BewegungsDaten Is Nothing Then Exit Sub
                    If AktuelleBewegung.BewegungsDaten.Aufnehmer Is AktuellerBetrieb Then IstZugang = True
                End If

                Dim ModusDetail As Biogas.ErfassungsModi = If(IstZugang, Biogas.ErfassungsModi.Aufnahme, Biogas.ErfassungsModi.Abgabe)
                Dim vm As New Biogas.vmZuAbgang(ModusDetail, AktuellesJahr, AktuellerBetrieb)

                If Neu Then

                    ' In IstWD mode the selected input must be a WirtschaftsDuenger, because CType
                    ' throws on any other type. Receiving fertilizer that belongs to the current
                    ' farm is refused.
                    Dim wd As WirtschaftsDuenger = CType(AktuellesMittel, WirtschaftsDuenger)
                    If wd.Betrieb Is AktuellerBetrieb Then
                        If IstZugang Then
                            MsgBox("Eigene Wirtschaftsdünger können nicht aufgenommen werden.", MsgBoxStyle.Information, "ProFlura")
                            Exit Sub
                        End If
                    End If

                    ' The new record uses the same MapObject as the stored movement collection.
                    Dim bw As New WDZuAbgaengeMengen(Daten.Instance(0))
                    bw.MapObject = DModell.Betriebsmittel.ZuAbGaenge.MapObject

                    vm.Daten = New WDZuAbgaengeMengen.WdZuAbgangMenge(bw)

                    vm.Daten.Datum = Now
                    vm.Material = CType(AktuellesMittel, WirtschaftsDuenger)
                    vm.ZeigeStandardDuenger = False
                    vm.MaterialFix = True
                    ' The current farm fills the own side of the movement: it is the supplier for
                    ' a dispatch and the receiver for a receipt.
                    If ModusDetail = Biogas.ErfassungsModi.Abgabe Then
                        vm.Daten.Lieferant = AktuellerBetrieb
                    Else
                        vm.Daten.Aufnehmer = AktuellerBetrieb
                    End If

                Else
                    If AktuelleBewegung Is Nothing Then Exit Sub
                    vm.Daten = AktuelleBewegung.BewegungsDaten.Clone(Nothing)
                    ' TS is read before Material is assigned and written back afterwards, so the
                    ' clone keeps its stored value whatever the Material assignment does to it.
                    Dim ts As Integer? = vm.Daten.TS
                    vm.Material = vm.Daten.Mittel
                    vm.Daten.TS = ts

                    ' The fertilizer type Id selects the dialog layout: -998 switches to analysis
                    ' input with details, and 0 shows the standard values.
                    If vm.Material.WirtschaftsduengerTyp.Id = -998 Then
                        vm.IstAnalyse = True
                        vm.HatDetails = True
                        vm.ZeigeStandardDuenger = False
                    ElseIf vm.Material.WirtschaftsduengerTyp.Id = 0 Then
                        vm.ZeigeStandard = True
                    End If

                End If

                ' The record and the dialog model point to each other, and the dialog binds to the
                ' model.
                vm.Daten.ViewModell = vm
                Dim fwp As New fwpMaterialZuAbgang With {.DataContext = vm}
                ' ShowDialog returns a nullable Boolean. Only True saves; cancelling or closing
                ' the window leaves the list unchanged.
                If fwp.ShowDialog Then

                    If Neu Then

                        Dim wd As WirtschaftsDuenger = TryCast(CType(vm.Daten, ZuAbgaengeMengen.ZuAbgangMenge).Mittel, WirtschaftsDuenger)

                    End If

                    vm.Daten.Speichern(True, True, Nothing)
                    ' The old row is removed before the new one is added, so the list keeps a
                    ' single row per stored record.
                    If Not Neu Then BewegungsListe.Remove(AktuelleBewegung)
                    Dim neueBewegung As New VmWDZuAbgang(Me) With {.BewegungsDaten = vm.Daten,
                                                                .BetMittel = vm.Daten.Mittel}
                    BewegungsListe.Add(neueBewegung)
                    AktuelleBewegung = neueBewegung
                    ' Recomputing with True refreshes the displayed totals for the saved record's
                    ' input.
                    BestandsWert(vm.Daten.Mittel, True)
                End If

            Else
                ' This local hides the EinzelLager property within this branch. It is taken from
                ' the settings that match the derived type and stays False for any other type; it
                ' only decides whether the dialog offers a farm choice.
                Dim EinzelLager As Boolean
                If TypeOf Me Is PSMittelVW Then
                    EinzelLager = DModell.AktuelleSettings.PSLagerEinzelbetrieb
                ElseIf TypeOf Me Is MineralDüngerVW Then
                    EinzelLager = DModell.AktuelleSettings.MDLagerEinzelbetrieb
                ElseIf TypeOf Me Is SaatgutVW Then
                    EinzelLager = DModell.AktuelleSettings.SaatgutlagerEinzelbetrieb
                End If

                Dim fwpVM As VMZuAbgang = New VMZuAbgang() With {.ShowBetrieb = EinzelLager,
                    .BetriebsView = Me.BetriebsView,
                    .IstWD = IstWD,
                    .IstZugang = IstZugang
                }

                If Neu Then

                    ' A new record is fixed to the selected input. AktBetrieb() becomes the
                    ' receiver for a receipt or the supplier for a dispatch, so the record falls
                    ' under the same farm that the balance is evaluated for.
                    fwpVM.Daten = New ZuAbgaengeMengen.ZuAbgangMenge(DModell.Betriebsmittel.ZuAbGaenge)
                    fwpVM.Mittel = AktuellesMittel
                    fwpVM.Daten.Mittel = AktuellesMittel
                    If IstZugang Then
                        fwpVM.Daten.Aufnehmer = AktBetrieb()
                    Else
                        fwpVM.Daten.Lieferant = AktBetrieb()
                    End If

                Else
                    If AktuelleBewegung Is Nothing OrElse AktuelleBewegung.BewegungsDaten Is Nothing Then Exit Sub
                    fwpVM.Daten = AktuelleBewegung.BewegungsDaten.Clone(Nothing)
                    fwpVM.Mittel = AktuellesMittel
                    ' As in the fertilizer branch, the direction shown in the dialog follows from
                    ' whether the current farm is the receiver.
                    If fwpVM.Daten.Aufnehmer Is AktuellerBetrieb Then
                        fwpVM.IstZugang = True
                    Else

                        fwpVM.IstZugang = False
                    End If
                End If

                Dim add As Object = fwpVM.Mittel
                fwpVM.Daten.ViewModell = fwpVM
                Dim fwp As New fwpZuAbgang With {.DataContext = fwpVM}
                If fwp.ShowDialog Then

                    ' Same save-and-replace order as the fertilizer branch; the recomputation uses
                    ' the dialog's input.
                    fwpVM.Daten.Speichern(True, True, Nothing)

                    If Not Neu Then BewegungsListe.Remove(AktuelleBewegung)
                    Dim neueBewegung As New VmWDZuAbgang(Me) With {.BewegungsDaten = fwpVM.Daten,
                                                                .BetMittel = fwpVM.Daten.Mittel}

                    BewegungsListe.Add(neueBewegung)
                    AktuelleBewegung = neueBewegung

                    BestandsWert(fwpVM.Mittel, True)
                End If

            End If
        End Sub


        ''' <summary>
        ''' Adds one application row per input, collective booking and farm with a nonzero quantity.
        ''' Each booking fills the dictionary with per-farm quantities, receiving the multi-farm
        ''' flag and the evaluation farm. Cost grows as inputs × bookings; 3 inputs and 10 bookings
        ''' give 30 calls.
        ''' </summary>
        Protected Sub AusbringwerteLaden()


            For Each BMittel In MittelListe

                Dim mengenInfos As New Dictionary(Of Betrieb, Buchen.Sammelbuchung.MengenInfo)

                For Each Sammelbuchung In DModell.Buchungen.Sammelbuchungen.SammelbuchungsListe.Values
                    ' The dictionary is reused for every booking, so it is cleared and seeded with
                    ' the evaluation farm so that its key exists before the booking adds to it.
                    mengenInfos.Clear()
                    mengenInfos(AktBetrieb) = New Buchen.Sammelbuchung.MengenInfo

                    Sammelbuchung.BetriebsmittelMengeDetailiert(mengenInfos, BMittel,
                                                            DModell.ProgrammConfig.Mutibetrieb, AktBetrieb)

                    For Each g In mengenInfos
                        ' Zero quantities are skipped, so bookings that do not use the input add
                        ' no rows.
                        If g.Value.Menge = 0 Then Continue For

                        BewegungsListe.Add(New VmWDZuAbgang(Me) With {
                                        .BuchungsDaten = Sammelbuchung,
                                        .DModell = DModell,
                                        .BuchungsMenge = g.Value.Menge,
                                        .BetMittel = BMittel,
                                        .Betrieb = g.Key,
                                        .AusbringDetails = g.Value.DetailListe
                                       })

                    Next

                Next
            Next

        End Sub

        ''' <summary>
        ''' Clears the derived class's stored balances and recomputes every input in MittelListe.
        ''' False keeps the displayed totals of the selected input unchanged.
        ''' </summary>
        Protected Sub BestandswerteErrechnen()

            BestandswerteClear()
            For Each pl In MittelListe
                BestandsWert(pl, False)
            Next

        End Sub


        ''' <summary>
        ''' Also switches the filter's per-farm check. It does not refresh the view; the next
        ''' BewegungenFiltern call applies it. AktBetrieb() and BestandsWert also read this flag.
        ''' </summary>
        Public Property EinzelLager As Boolean
            Set(value As Boolean)
                _EinzelLager = value

                BeWegFilter.BetriebAuswerten = value

            End Set
            Get
                Return _EinzelLager
            End Get
        End Property
        Dim _EinzelLager As Boolean

        ''' <summary>
        ''' Computes the closing stock of BM for AktuellesJahr as opening + receipts − dispatches −
        ''' applications. In multi-farm separate mode, both the stored opening quantity and the
        ''' movements are limited to AktBetrieb(); otherwise the farm is ignored. Example: opening
        ''' 100, receipts 50.504, dispatches 20, applications 30.256 (rounded to 30.26) give
        ''' 100.244. That value is returned, while 100.24 goes to MittelBestand and the displayed
        ''' Bestand.
        ''' </summary>
        Public Function BestandsWert(BM As BetriebsmittelElementMaster, WerteAusweisen As Boolean) As Double

            Dim Anfang As Double = 0
            ' When values are shown, the typed StartMenge is used, so an edited or first opening
            ' stock counts before it is saved.
            If StartMenge.HasValue And WerteAusweisen Then
                Anfang = StartMenge.Value
            Else
                If DModell.ProgrammConfig.Mutibetrieb AndAlso EinzelLager Then
                    ' If several stored records match, the first one enumerated supplies the
                    ' opening quantity; a record without a quantity leaves it at 0.
                    Dim mittel As IEnumerable(Of BetriebsmittelJahresStartMenge) = DModell.Betriebsmittel.JahresStartMengen.StartMengen.Values.Where(
                                Function(SMEnge As BetriebsmittelJahresStartMenge) As Boolean
                                    If SMEnge.Mittel Is Nothing Then Return False
                                    If SMEnge.Jahr <> AktuellesJahr Then Return False
                                    If SMEnge.Mittel.Id <> BM.Id Then Return False
                                    If SMEnge.Betrieb IsNot AktBetrieb() Then Return False
                                    Return True
                                End Function)

                    If mittel.Count <> 0 AndAlso mittel(0).Menge.HasValue Then Anfang = mittel(0).Menge.Value
                Else
                    ' Without separate farms, the first stored record for this input and year is
                    ' taken, whichever farm it belongs to.
                    Dim Mittel As IEnumerable(Of BetriebsmittelJahresStartMenge) = DModell.Betriebsmittel.JahresStartMengen.StartMengen.Values.Where(
                        Function(SMEnge As BetriebsmittelJahresStartMenge) As Boolean
                            If SMEnge.Mittel Is Nothing Then Return False
                            If SMEnge.Jahr <> AktuellesJahr Then Return False
                            Return SMEnge.Mittel.Id = BM.Id
                        End Function)
                    If Mittel.Count <> 0 AndAlso Mittel(0).Menge.HasValue Then Anfang = Mittel(0).Menge.Value
                End If
            End If

            Dim Ausbring As Double
            Dim Zugang As Double
            Dim Abgang As Double

            Dim BWListe As IEnumerable(Of VmWDZuAbgang)

            ' In separate mode, application rows are matched to BM by object identity, while
            ' receipts and dispatches are matched by Id. All three sums count only rows of
            ' AktBetrieb().
            If DModell.ProgrammConfig.Mutibetrieb AndAlso EinzelLager Then
                BWListe = BewegungsListe.Where(Function(BeWe As VmWDZuAbgang) As Boolean
                                                   If BeWe.Mittel Is Nothing Then Return False
                                                   If BeWe.Geloescht Then Return False
                                                   If BeWe.Datum.Year <> AktuellesJahr Then Return False
                                                   If BeWe.BuchungsTyp <> BuchunsTypen.Ausbringung Then Return False
                                                   If BeWe.Betrieb IsNot AktBetrieb() Then Return False
                                                   Return BeWe.Mittel Is BM
                                               End Function)

                ' Sum over an empty selection is 0, so an input without movements keeps its
                ' opening quantity.
                Ausbring = BWListe.Sum(Function(BeWe As VmWDZuAbgang) BeWe.Menge)


                BWListe = BewegungsListe.Where(Function(BeWe As VmWDZuAbgang) As Boolean
                                                   If BeWe.Mittel Is Nothing Then Return False
                                                   If BeWe.Geloescht Then Return False
                                                   If BeWe.Datum.Year <> AktuellesJahr Then Return False
                                                   If BeWe.BuchungsTyp <> BuchunsTypen.Zugang Then Return False
                                                   If BeWe.Betrieb IsNot AktBetrieb() Then Return False
                                                   Return BeWe.Mittel.Id = BM.Id
                                               End Function)

                Zugang = BWListe.Sum(Function(BeWe As VmWDZuAbgang) BeWe.Menge)


                BWListe = BewegungsListe.Where(Function(BeWe As VmWDZuAbgang) As Boolean
                                                   If BeWe.Mittel Is Nothing Then Return False
                                                   If BeWe.Geloescht Then Return False
                                                   If BeWe.Datum.Year <> AktuellesJahr Then Return False
                                                   If BeWe.BuchungsTyp <> BuchunsTypen.Abgabe Then Return False
                                                   If BeWe.Betrieb IsNot AktBetrieb() Then Return False
                                                   Return BeWe.Mittel.Id = BM.Id
                                               End Function)

                Abgang = BWListe.Sum(Function(BeWe As VmWDZuAbgang) BeWe.Menge)

            Else
                BWListe = BewegungsListe.Where(Function(BeWe As VmWDZuAbgang) As Boolean
                                                   If BeWe.Mittel Is Nothing Then Return False
                                                   If BeWe.Geloescht Then Return False
                                                   If BeWe.Datum.Year <> AktuellesJahr Then Return False
                                                   If BeWe.BuchungsTyp <> BuchunsTypen.Zugang Then Return False
                                                   Return BeWe.Mittel.Id = BM.Id
                                               End Function)


                Zugang = BWListe.Sum(Function(BeWe As VmWDZuAbgang) BeWe.Menge)

                BWListe = BewegungsListe.Where(Function(BeWe As VmWDZuAbgang) As Boolean
                                                   If BeWe.Mittel Is Nothing Then Return False
                                                   If BeWe.Geloescht Then Return False
                                                   If BeWe.Datum.Year <> AktuellesJahr Then Return False
                                                   If BeWe.BuchungsTyp <> BuchunsTypen.Abgabe Then Return False
                                                   Return BeWe.Mittel.Id = BM.Id
                                               End Function)
                Abgang = BWListe.Sum(Function(BeWe As VmWDZuAbgang) BeWe.Menge)


                BWListe = BewegungsListe.Where(Function(BeWe As VmWDZuAbgang) As Boolean
                                                   If BeWe.Mittel Is Nothing Then Return False
                                                   If BeWe.Geloescht Then Return False
                                                   If BeWe.Datum.Year <> AktuellesJahr Then Return False
                                                   If BeWe.BuchungsTyp <> BuchunsTypen.Ausbringung Then Return False
                                                   Return BeWe.Mittel.Id = BM.Id
                                               End Function)

                Ausbring = BWListe.Sum(Function(BeWe As VmWDZuAbgang) BeWe.Menge)

            End If

            ' Only the application total is rounded before the balance is formed; receipts and
            ' dispatches enter OP unrounded.
            Ausbring = Math.Round(Ausbring, 2)

            Dim OP As Double = Anfang + Zugang - Abgang - Ausbring

            MittelBestand(Math.Round(OP, 2), BM)

            ' The public totals and their change notifications are updated only on request, so
            ' batch recomputation does not disturb what the screen shows for the selected input.
            If WerteAusweisen Then
                Zugekauft = Math.Round(Zugang, 2)
                Abgegeben = Math.Round(Abgang, 2)
                Bestand = Math.Round(OP, 2)
                Ausgebracht = Math.Round(Ausbring, 2)

                OnPropertyChanged("Zugekauft")
                OnPropertyChanged("Abgegeben")
                OnPropertyChanged("Bestand")
                OnPropertyChanged("Ausgebracht")

            End If
            Return OP
        End Function

        ''' <summary>
        ''' Switching farm saves a pending opening quantity under the old farm, then refilters,
        ''' loads the new farm's opening quantity and recomputes all balances. Any exception goes to
        ''' the error window instead of reaching the caller. The getter falls back to the model's
        ''' current farm while nothing is set.
        ''' </summary>
        Public Property AktuellerBetrieb As Betrieb
            Set(value As Betrieb)
                Try
                    ' Must run before the field changes, because a newly created start record
                    ' takes its farm from AktBetrieb(), which reads this property in separate
                    ' mode.
                    JahresAnfangsWertSpeichern()
                    _AktuellerBetrieb = value
                    BeWegFilter.Betrieb = value
                    BewegungenFiltern()
                    JahresAnfangsWertLesen()
                    BestandswerteErrechnen()
                Catch ex As Exception
                    Print.FehlerWindow(ex, "DatenVerwaltung -> VMBetriebsmittelMaster -> AktuellerBetrieb", 220, False, Nothing)
                End Try
            End Set
            Get
                If _AktuellerBetrieb Is Nothing Then
                    _AktuellerBetrieb = DModell.AktuellerBetrieb
                End If

                Return _AktuellerBetrieb
            End Get
        End Property
        Dim _AktuellerBetrieb As Betrieb


        Public Property BetriebsView As ListCollectionView

        ''' <summary>
        ''' Changing the year follows the same order as changing the farm. The pending opening
        ''' quantity is saved first because a new start record takes _AktuellesJahr as its year.
        ''' </summary>
        Public Property AktuellesJahr() As Integer
            Set(ByVal value As Integer)

                JahresAnfangsWertSpeichern()

                _AktuellesJahr = value

                BeWegFilter.Jahr = value
                BewegungenFiltern()

                JahresAnfangsWertLesen()

                BestandswerteErrechnen()

            End Set
            Get
                Return _AktuellesJahr
            End Get
        End Property
        Dim _AktuellesJahr As Integer


        ''' <summary>
        ''' Filled in the constructor with the selectable years.
        ''' </summary>
        Public Property Jahresliste() As ObservableCollection(Of Integer) = New ObservableCollection(Of Integer)
        ''' <summary>
        ''' Marks the opening quantity as changed so the flag is saved on the next switch; a saved
        ''' fixed flag makes BestandÜbertragen leave that year's quantity alone.
        ''' </summary>
        Public Property StartmengeFix As Boolean
            Set(ByVal value As Boolean)
                _StartmengeFix = value
                StartwertVerändert = True
                OnPropertyChanged("StartmengeFix")
            End Set
            Get
                Return _StartmengeFix
            End Get
        End Property
        Private _StartmengeFix As Boolean

        Public Property AktuellerIndex As Integer

        Public Property StartMenge As Double?
            Set(ByVal value As Double?)
                ' The value is taken whenever either side has no value or the values differ. Old 5
                ' and new 5 changes nothing; old 5 and new Nothing, or old Nothing and new 5, both
                ' update and mark the value as changed.
                If Not (_StartMenge.HasValue And value.HasValue) OrElse _StartMenge <> value Then
                    _StartMenge = value
                    StartwertVerändert = True
                    ' The value is written through to the cached record before anything is saved.
                    If AktuellesMittelStartWert IsNot Nothing Then AktuellesMittelStartWert.Menge = value
                End If
                ' The displayed totals are recomputed and the change is announced even when the
                ' value stayed the same.
                BestandsWert(AktuellesMittel, True)
                OnPropertyChanged("StartMenge")

            End Set
            Get
                Return _StartMenge
            End Get
        End Property
        Dim _StartMenge As Double?

        ''' <summary>
        ''' Dirty flag for the opening quantity. JahresAnfangsWertSpeichern writes only when it is
        ''' set, and JahresAnfangsWertLesen clears it after loading.
        ''' </summary>
        Dim StartwertVerändert As Boolean
        ''' <summary>
        ''' Stored start record for the current input, year and farm, or Nothing while none exists.
        ''' JahresAnfangsWertSpeichern creates it on the first save.
        ''' </summary>
        Dim AktuellesMittelStartWert As BetriebsmittelJahresStartMenge
        ''' <summary>
        ''' Writes the opening quantity and its fixed flag to the start record, creating the record
        ''' from AktBetrieb(), _AktuellesMittel and _AktuellesJahr when needed. Callers run it
        ''' before changing any of those, so the values land under the old selection. Organic
        ''' fertilizer, no selected input or an unchanged value skip the save.
        ''' </summary>
        Friend Sub JahresAnfangsWertSpeichern()

            If IstWD Then Exit Sub

            If AktuellesMittel Is Nothing Then Exit Sub

            If StartwertVerändert = False Then Exit Sub
            If AktuellesMittelStartWert Is Nothing Then
                AktuellesMittelStartWert = New BetriebsmittelJahresStartMenge(DModell.Betriebsmittel.JahresStartMengen)

                AktuellesMittelStartWert.Betrieb = AktBetrieb()
                AktuellesMittelStartWert.Mittel = _AktuellesMittel
                AktuellesMittelStartWert.Jahr = _AktuellesJahr
            End If
            AktuellesMittelStartWert.Menge = StartMenge
            AktuellesMittelStartWert.MengeFix = StartmengeFix
            AktuellesMittelStartWert.Speichern(True, True, Nothing)

        End Sub

        ''' <summary>
        ''' Loads the stored opening quantity for AktBetrieb(), the selected input and the year
        ''' through the property setters, so the totals are recomputed and the bindings notified.
        ''' Year 0 means the year has not been set yet, as during construction.
        ''' </summary>
        Private Sub JahresAnfangsWertLesen()

            If AktBetrieb() Is Nothing Then Exit Sub
            If AktuellesMittel Is Nothing Then Exit Sub
            If AktuellesJahr = 0 Then Exit Sub

            Dim Jahresstartmenge As IEnumerable(Of BetriebsmittelJahresStartMenge) = DModell.Betriebsmittel.JahresStartMengen.StartMengen.Values.Where(
                Function(SMEnge As BetriebsmittelJahresStartMenge) As Boolean
                    If SMEnge.Jahr <> AktuellesJahr OrElse SMEnge.Mittel Is Nothing Then
                        Return False
                    End If
                    If SMEnge.Betrieb IsNot AktBetrieb() Then
                        Return False
                    End If
                    Return SMEnge.Mittel.Id = AktuellesMittel.Id
                End Function)

            ' A nonzero count converts to True.
            If Jahresstartmenge.Count Then
                AktuellesMittelStartWert = Jahresstartmenge(0)
                StartMenge = AktuellesMittelStartWert.Menge
                StartmengeFix = AktuellesMittelStartWert.MengeFix
            Else
                AktuellesMittelStartWert = Nothing
                StartmengeFix = Nothing
                StartMenge = Nothing
            End If
            ' Loading goes through the setters, which mark the value as changed, so the flag is
            ' reset here to keep a mere load from being saved.
            StartwertVerändert = False
        End Sub

        ''' <summary>
        ''' Ausgebracht, Zugekauft, Abgegeben and Bestand hold the rounded totals of the selected
        ''' input and are set only by BestandsWert with WerteAusweisen True.
        ''' </summary>
        Public Property Ausgebracht As Double?

        Public Property Zugekauft As Double?


        Public Property Abgegeben As Double?

        Public Property Bestand As Double?

        Public Property EH As String

        ''' <summary>
        ''' Chooses how the account-sheet export shows applications: as one line per field
        ''' assignment, or summed into a single total.
        ''' </summary>
        Public Property AusbringDetails As Boolean

        ''' <summary>
        ''' Starts a new dispatch of the selected input.
        ''' </summary>
        Public Sub OnAbgang()
            ZeigeErweitertesNeu = False
            OnBestandEdit(Nothing, True, False)
        End Sub
        Public Sub OnAusgabe()
            ZeigeErweitertesNeu = False
        End Sub
        ''' <summary>
        ''' Exports an account sheet of the rows now visible in BewegungsView, so it covers the same
        ''' input, year and farm as the screen, in date order. Receipts and dispatches carry their
        ''' partner farm. Application rows are either expanded into per-field lines or added into
        ''' one total, depending on AusbringDetails.
        ''' </summary>
        Public Sub OnKontenblatt()

            If AktuellesMittel Is Nothing Then Exit Sub

            Dim beContainer As New ImExport.ExportExcel.BetriebsmittelContainer With {
                .BMittel = AktuellesMittel,
                .Anfangsbestand = StartMenge,
                .Endbestand = Bestand
            }
            ' The total starts from 0 because application quantities are added into it below.
            If Not AusbringDetails Then beContainer.Ausbringung = 0

            For Each g As VmWDZuAbgang In BewegungsView

                Dim BeETail As New ImExport.ExportExcel.BetriebsmittelContainer.BewegungsDetail With {
                        .Datum = g.Datum,
                        .Menge = g.Menge
                    }

                Select Case g.BuchungsTyp
                    Case BuchunsTypen.Abgabe
                        BeETail.BewegungsTyp = ImExport.ExportExcel.BetriebsmittelContainer.BewegnungsTypen.Abgabe

                        BeETail.Partner = g.BewegungsDaten.Aufnehmer
                        beContainer.BewegungsListe.Add(BeETail)
                    Case BuchunsTypen.Zugang
                        BeETail.BewegungsTyp = ImExport.ExportExcel.BetriebsmittelContainer.BewegnungsTypen.Zugang

                        BeETail.Partner = g.BewegungsDaten.Lieferant
                        beContainer.BewegungsListe.Add(BeETail)
                    Case Else
                        If AusbringDetails Then
                            Dim BerMenge As Double = 0
                            ' The booking's rate for the selected input; if several details match,
                            ' the last one wins. Each field line is area × rate × factor, for
                            ' example 2.5 × 120 × 1 = 300.
                            For Each det In g.BuchungsDaten.Details

                                If det.Mittel Is AktuellesMittel Then BerMenge = det.Menge
                            Next
                            For Each zuO In g.BuchungsDaten.Zuordnungen
                                If zuO.Anzeigen Then

                                    Dim ok As Boolean

                                    ' In separate mode, only fields of the current farm are
                                    ' exported. Otherwise only fields of the farm the row was
                                    ' booked for, so a booking split over several farms does not
                                    ' repeat its fields under each row.
                                    If EinzelLager Then
                                        If zuO.Schlag.Betrieb Is AktuellerBetrieb Then ok = True Else ok = False
                                    Else
                                        If zuO.Schlag.Betrieb Is g.Betrieb Then
                                            ok = True
                                        Else
                                            ok = False
                                        End If
                                    End If
                                    If ok Then

                                        Dim ausbring As New ImExport.ExportExcel.BetriebsmittelContainer.BewegungsDetail With {
                                            .BewegungsTyp = ImExport.ExportExcel.BetriebsmittelContainer.BewegnungsTypen.Ausbringung,
                                            .Datum = zuO.Datum,
                                            .Schlag = zuO.Schlag,
                                            .Satz = zuO.Satz,
                                            .Menge = zuO.Einsatzflaeche * BerMenge * zuO.Faktor
                                        }
                                        beContainer.BewegungsListe.Add(ausbring)
                                    End If
                                End If
                            Next
                        Else
                            beContainer.Ausbringung += g.Menge
                        End If

                End Select


            Next

            ExcelAusgabe.Exportieren(ExportModus.Einzelblatt, ExportUmfang.nur_Anzeige, beContainer, Nothing)

        End Sub


        ''' <summary>
        ''' Created on first use and reused for later exports.
        ''' </summary>
        Public ReadOnly Property ExcelAusgabe As ExportToExcel
            Get
                If _ExcelAusgabe Is Nothing Then _ExcelAusgabe = New ExportToExcel
                Return _ExcelAusgabe
            End Get
        End Property
        Private _ExcelAusgabe As ExportToExcel


        Public Property ZeigeBestand As Boolean = True
        Public Property ZeigeAnfall As Boolean = False
        Public Property ZeigeAnfangsbestand As Boolean = True

        Private AktBW As VmWDZuAbgang

        ''' <summary>
        ''' Plain wrapper over AktBW without change notification. Edit, delete and print set it from
        ''' their argument before using it.
        ''' </summary>
        Public Property AktuelleBewegung As VmWDZuAbgang
            Set(value As VmWDZuAbgang)
                AktBW = value
            End Set
            Get
                Return AktBW
            End Get
        End Property


        ''' <summary>
        ''' Rows for all inputs and years. The constructor fills it from stored transfers,
        ''' AusbringwerteLaden adds application rows, and edits replace rows. BewegungsView is the
        ''' filtered, date-sorted view over it.
        ''' </summary>
        Public Property BewegungsListe As ObservableCollection(Of VmWDZuAbgang) = New ObservableCollection(Of VmWDZuAbgang)
        Public Property BewegungsView As ListCollectionView

        Dim _AktuellesMittel As BetriebsmittelElementMaster
        ''' <summary>
        ''' Switching input saves the old input's pending opening quantity first, since the save
        ''' reads _AktuellesMittel. Setting Nothing leaves the previous filter in place and skips
        ''' the recomputation.
        ''' </summary>
        Public Property AktuellesMittel As BetriebsmittelElementMaster
            Get
                Return _AktuellesMittel
            End Get
            Set(Mittel As BetriebsmittelElementMaster)

                JahresAnfangsWertSpeichern()

                _AktuellesMittel = Mittel
                If Mittel IsNot Nothing Then
                    BeWegFilter.Betriebsmittel = AktuellesMittel
                    BewegungenFiltern()
                End If
                OnPropertyChanged("AktuellesMittel")
                JahresAnfangsWertLesen()
                If _AktuellesMittel IsNot Nothing Then
                    BestandsWert(_AktuellesMittel, True)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Carries a closing quantity forward as next year's opening quantity for AktBetrieb(): for
        ''' year N it creates the record for N + 1 or updates the existing one. An input with an
        ''' empty Guid is ignored.
        ''' </summary>
        Public Sub BestandÜbertragen(BM As BetriebsmittelElementMaster, Menge As Double)

            If BM.Id = Guid.Empty Then Exit Sub

            Dim jahrsMengen As IEnumerable(Of BetriebsmittelJahresStartMenge) = DModell.Betriebsmittel.JahresStartMengen.StartMengen.Values.Where(
                Function(SM As BetriebsmittelJahresStartMenge) As Boolean
                    If SM.Mittel Is Nothing Then Return False
                    If SM.Mittel.Id <> BM.Id Then Return False
                    If SM.Betrieb IsNot AktBetrieb() Then Return False
                    Return SM.Jahr = AktuellesJahr + 1

                End Function)
            If jahrsMengen.Count = 0 Then ' Noch kein Wert vorhanden.
                Dim NeueSM = New BetriebsmittelJahresStartMenge(DModell.Betriebsmittel.JahresStartMengen) With {
                    .Betrieb = AktBetrieb(),
                    .Jahr = AktuellesJahr + 1,
                    .Menge = Menge,
                    .Mittel = BM
                }
                NeueSM.Speichern(True, True, Nothing)
            Else
                ' Ein von Hand festgelegter Wert bleibt erhalten.
                If jahrsMengen(0).MengeFix Then Exit Sub

                jahrsMengen(0).Menge = Menge
                jahrsMengen(0).Speichern(True, True, Nothing)
            End If

        End Sub
        ''' <summary>
        ''' Only asks the user; returns True only for Yes.
        ''' </summary>
        Public Function FrageBestandÜbertragen() As Boolean

            Dim Antwort As MsgBoxResult = MsgBox("Betriebsmittelbestand fortschreiben" & Environment.NewLine & Environment.NewLine &
                                       "Sollen alle positiven Bestände in das folgende Jahr als Anfangsbestand übertragen werden?",
                                       MsgBoxStyle.YesNo Or MsgBoxStyle.Question,
                                       "ProFlura")

            Return Antwort = MsgBoxResult.Yes

        End Function

        ''' <summary>
        ''' MittelBestand receives each input's rounded balance from BestandsWert, and
        ''' BestandswerteClear runs before a full recomputation.
        ''' </summary>
        Public MustOverride Sub MittelBestand(Menge As Double, BM As BetriebsmittelElementMaster)
        Public MustOverride Sub BestandswerteClear()

        Public MustOverride Sub OnItemEdit(Id As Guid?, Neu As Boolean)

        Public MustOverride Property FilterModus As FilterModi
        Public MustOverride Sub OnBestandFortschreiben()
        ''' <summary>
        ''' Raises change notification; OnAbgang and OnAusgabe reset it to False.
        ''' </summary>
        Public Property ZeigeErweitertesNeu As Boolean
            Set(value As Boolean)
                _ZeigeErweiteresNeu = value
                OnPropertyChanged("ZeigeErweitertesNeu")
            End Set
            Get
                Return _ZeigeErweiteresNeu
            End Get
        End Property
        Private _ZeigeErweiteresNeu As Boolean

        ''' <summary>
        ''' Farm selection shows only farms with Anzeigen set that are not partners.
        ''' </summary>
        Public Class BetriebsFilter
            Public Function Filter(item As Object) As Boolean
                Dim be As Betrieb = TryCast(item, Betrieb)
                If be Is Nothing Then Return False
                If be.Anzeigen = False Then Return False
                If be.IstPartner Then Return False
                Return True
            End Function
        End Class

        ''' <summary>
        ''' Builds the farm view, wraps each stored transfer as a row and creates the sorted
        ''' movement view. It then derives the year range and sets the farm and year, whose setters
        ''' refilter and recompute. Any exception, including from an empty field list, goes to the
        ''' error window.
        ''' </summary>
        Public Sub New()

            Try
                BetriebsView = New ListCollectionView(DModell.Grunddaten.Betriebe.BetriebsListe.DataCollection)
                Dim bf = New BetriebsFilter()
                BetriebsView.Filter = AddressOf bf.Filter

                For Each m In DModell.Betriebsmittel.ZuAbGaenge.BewegungsListe.Values

                    BewegungsListe.Add(New VmWDZuAbgang(Me) With {
                                       .BewegungsDaten = m,
                                       .BetMittel = m.Mittel
                                       })

                Next
                BewegungsView = New ListCollectionView(BewegungsListe)

                ' The account-sheet export follows this date order.
                BewegungsView.SortDescriptions.Add(New SortDescription("Datum", ListSortDirection.Ascending))

                ' Min throws on an empty sequence, which happens when no field has a harvest year
                ' after 2010; the Catch below handles it.
                Dim ersteErntejahr As Integer = DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(S As Datenmodel.GrundDaten.Schlaege.Schlag) S.Erntejahr > 2010).Min(Function(S As Datenmodel.GrundDaten.Schlaege.Schlag) S.Erntejahr)

                ' Set before the year: with no input selected and the year still 0, its save and
                ' load steps do nothing, and the filter is refreshed once.
                AktuellerBetrieb = DModell.AktuellerBetrieb

                ' For a first harvest year Y, the list runs from Y − 1 up to the current year.
                For Jahr As Integer = ersteErntejahr - 1 To Now.Year
                    Jahresliste.Add(Jahr)

                Next

                Dim letztesErnteJahr As Integer = DModell.Grunddaten.Schlaege.SchlagListe.Values.Max(Function(S As Datenmodel.GrundDaten.Schlaege.Schlag) S.Erntejahr)
                ' Next year is offered only when some field already has a harvest year beyond the
                ' current year.
                If letztesErnteJahr > Now.Year Then Jahresliste.Add(Now.Year + 1)

                ' Defaults to the latest harvest year after 2010, capped at the current year. Each
                ' assignment runs the year setter with its save, refilter, load and recompute
                ' steps.
                AktuellesJahr = DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(S As Datenmodel.GrundDaten.Schlaege.Schlag) S.Erntejahr > 2010).Max(Function(S As Datenmodel.GrundDaten.Schlaege.Schlag) S.Erntejahr)
                If AktuellesJahr > Now.Year Then AktuellesJahr = Now.Year
            Catch ex As Exception
                Print.FehlerWindow(ex, "DatenVerwaltung -> VMBetriebsmittelMaster -> NEW", 353, False, Nothing)
            End Try

        End Sub

    End Class
End Namespace
