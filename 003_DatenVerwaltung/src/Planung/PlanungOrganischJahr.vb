' Builds the calendar-year balance of organic fertiliser for the current farm and shows it in a
' modal dialog. Eintragen reads fields, stock movements, collective bookings and start-of-year
' quantities. It fills JahresWert with N, P and K totals, groups fields into VmJahresSchlag
' entries and derives per-hectare values. GetControl runs it before binding the control, and Show
' wraps that control in a container window. The culture picker drives a filter object that
' SchlagView consults, so choosing a Kultur narrows the field list without rebuilding it.
' Eintragen adds onto existing totals and lists, so its results assume a fresh instance.
Imports System.Windows.Data
Imports DatenVerwaltung.Betriebsmittel
Imports DatenVerwaltung.Betriebsmittel.WDRechner
Imports Datenmodel
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Betriebsmittel.ZuAbgaengeMengen
Imports Datenmodel.Betriebsmittel.WDZuAbgaengeMengen
Imports Datenmodel.Buchen
Imports Datenmodel.Flächen
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Kulturen
Imports Datenmodel.GrundDaten.Schlaege
Imports Datenmodel.SharedTypes
Imports Datenmodel.SharedTypes.DungJahr

Namespace Planung
''' <summary>
''' Holds the computed year values as bindable properties; all of them are filled by Eintragen, not
''' by their setters.
''' </summary>
Public Class PlanungOrganischJahr
    Inherits DatenViewMaster

#Region "Properties"


    ''' <summary>
    ''' Summed area of the qualifying main-use fields minus DuengeVerbotFlaeche; it is the divisor
    ''' of every per-hectare value below.
    ''' </summary>
    Public Property DuengeFlaeche As Double

    ''' <summary>
    ''' Summed slurry-ban area of the same fields; unlike DuengeVerbotFlaeche it is not subtracted
    ''' from DuengeFlaeche.
    ''' </summary>
    Public Property GuelleVerbotFlaeche As Double
    Public Property DuengeVerbotFlaeche As Double

    ''' <summary>
    ''' Per-hectare N values over DuengeFlaeche, for real, planned and combined amounts; the Naus
    ''' variants leave grazing N out.
    ''' </summary>
    Public Property NrealHA As Double
    Public Property NplanHA As Double
    Public Property NgesHA As Double
    Public Property NausRealHA As Double
    Public Property NausPlanHA As Double
    Public Property NausGesHA As Double
    Public Property NweideHA As Double



    ''' <summary>
    ''' Opens the control modally with the main window as owner; ShowDialog blocks until the dialog
    ''' closes.
    ''' </summary>
    Public Overrides Sub Show()
        MyBase.Show()
        Dim Container = New fwpContainerWindow()
        Container.Title = "Organische Düngung im Kalenderjahr"
        Container.ChildContainer.Children.Add(Me.GetControl())
        Container.Owner = Me.DModell.MainWindow
        Container.ShowDialog()

    End Sub

    ''' <summary>
    ''' Eintragen runs before DataContext is set so the bindings read finished totals and lists; the
    ''' plain List collections raise no change events, so filling them after binding would not reach
    ''' the UI.
    ''' </summary>
    Public Overrides Function GetControl() As System.Windows.Controls.UserControl
        Dim ctrl = New ucNorganischJahr()
        Me.Eintragen()
        ctrl.DataContext = Me
        Return ctrl
    End Function


    ''' <summary>
    ''' Must stay declared before SchlagView, because field initialisers run in order and SchlagView
    ''' wraps this list instance.
    ''' </summary>
    Public Property JahresSchlaege As List(Of VmJahresSchlag) = New List(Of VmJahresSchlag)

    ''' <summary>
    ''' Over a plain List the view does not notice additions; it shows the filled entries because
    ''' assigning Filter in AktuelleKultur refreshes it after Eintragen has added them.
    ''' </summary>
    Public Property SchlagView As ListCollectionView = New ListCollectionView(Me.JahresSchlaege)

    Public Property KulturListe As List(Of Datenmodel.GrundDaten.Kulturen.Kultur) = New List(Of Datenmodel.GrundDaten.Kulturen.Kultur)
    ''' <summary>
    ''' Single filter object used by SchlagView; changing its Kultur and reassigning the delegate is
    ''' how a selection takes effect.
    ''' </summary>
    Private SFilter As SchlagFilter = New SchlagFilter()
    Private _AktuelleKultur As Datenmodel.GrundDaten.Kulturen.Kultur

    ''' <summary>
    ''' Setting the culture updates the filter and reassigns SchlagView.Filter, which makes the view
    ''' re-evaluate every entry.
    ''' </summary>
    Public Property AktuelleKultur As Datenmodel.GrundDaten.Kulturen.Kultur
        Get
            Return Me._AktuelleKultur
        End Get
        Set(value As Datenmodel.GrundDaten.Kulturen.Kultur)
            Me._AktuelleKultur = value
            Me.SFilter.Kultur = value
            Me.SchlagView.Filter = AddressOf Me.SFilter.Filter
        End Set
    End Property


    ''' <summary>
    ''' Predicate for SchlagView: a Kultur whose Id is Nothing lets every entry through; otherwise
    ''' an entry passes only if its first use has exactly this Kultur object as main culture.
    ''' </summary>
    Private Class SchlagFilter
        Public Kultur As Datenmodel.GrundDaten.Kulturen.Kultur
        Public Function Filter(ByVal item As Object) As Boolean
            Dim Schlag As VmJahresSchlag = TryCast(item, VmJahresSchlag)
            If Not Schlag Is Nothing Then
                ' Kultur has to be assigned before the view calls this, since Kultur.Id is read
                ' without a null check.
                If Kultur.Id Is Nothing Then Return True
                ' Reference comparison; a missing Nutzung1 yields Nothing, which never matches a
                ' set Kultur, so such entries are hidden.
                Return Kultur Is Schlag.Nutzung1?.Hauptkultur
            End If
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Year totals for N, P and K (intake, output, production, spread, planned, grazing, balance)
    ''' plus the fertiliser lists, all filled by Eintragen.
    ''' </summary>
    Public Property JahresWert As VmJahresDungMengen = New VmJahresDungMengen()


#End Region

    Private _WDrechner As WDBerechnen

    ''' <summary>
    ''' Created on first access and reused afterwards.
    ''' </summary>
    Public ReadOnly Property WDRechner As WDBerechnen
        Get
            If Me._WDrechner Is Nothing Then Me._WDrechner = New WDBerechnen()
            Return Me._WDrechner
        End Get

    End Property

    ''' <summary>
    ''' Fills all values in a fixed order: areas, intake and output movements, field entries with
    ''' details, planned and spread amounts, start quantities, totals, balance, per-hectare values
    ''' and culture list. Later steps read earlier results, e.g. the per-hectare values need
    ''' DuengeFlaeche and the balance needs the grazing choice.
    ''' </summary>
    Public Sub Eintragen()


        ' All three area sums share one field filter: visible, current harvest year, current farm,
        ' main use (NutzNummer 0), with a main culture whose category key is not "X".
        Me.DuengeFlaeche = (From S As Schlag In Me.DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Anzeigen _
                         AndAlso S.Erntejahr = Me.DModell.AktuellesJahr _
                         AndAlso S.Betrieb Is Me.DModell.AktuellerBetrieb AndAlso S.NutzNummer = 0 _
                         AndAlso S.Hauptkultur IsNot Nothing _
                         AndAlso S.Hauptkultur.Kulturgruppe.KulturKategorie.Key <> "X" _
                         Select S.Flaeche).Sum()
        Me.GuelleVerbotFlaeche = (From S As Schlag In Me.DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Anzeigen _
                         AndAlso S.Erntejahr = Me.DModell.AktuellesJahr _
                         AndAlso S.Betrieb Is Me.DModell.AktuellerBetrieb AndAlso S.NutzNummer = 0 _
                         AndAlso S.Hauptkultur IsNot Nothing _
                         AndAlso S.Hauptkultur.Kulturgruppe.KulturKategorie.Key <> "X" _
                         Select S.GuelleVerbot).Sum()
        Me.DuengeVerbotFlaeche = (From S As Schlag In Me.DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Anzeigen _
                         AndAlso S.Erntejahr = Me.DModell.AktuellesJahr _
                         AndAlso S.Betrieb Is Me.DModell.AktuellerBetrieb AndAlso S.NutzNummer = 0 _
                         AndAlso S.Hauptkultur IsNot Nothing _
                         AndAlso S.Hauptkultur.Kulturgruppe.KulturKategorie.Key <> "X" _
                         Select S.DuenegeVerbot).Sum()

        ' Example: 50 ha qualifying area with 4 ha fertiliser ban gives DuengeFlaeche 46 ha.
        Me.DuengeFlaeche -= Me.DuengeVerbotFlaeche
        ' Keyed by fertiliser; collects received quantities here and planned and spread amounts
        ' later, then feeds ZugangsListe.
        Dim DungListe = New Dictionary(Of BetriebsmittelElementMaster, Datenmodel.SharedTypes.DungJahr.VmZuAbgang)
        Me.JahresWert.Jahr = Me.DModell.AktuellesJahr
        ' Intake: visible movements dated in the current calendar year with the current farm as
        ' receiver and an on-farm fertiliser as item.
        For Each Z As ZuAbgangMenge In (From A As ZuAbgangMenge In Me.DModell.Betriebsmittel.ZuAbGaenge.BewegungsListe.Values Where A.Anzeigen _
                 AndAlso A.Datum.Year = Me.DModell.AktuellesJahr _
                 And A.Aufnehmer Is Me.DModell.AktuellerBetrieb AndAlso TypeOf A.Mittel Is WirtschaftsDuenger)
            Dim WDMenge = TryCast(Z, WdZuAbgangMenge)
            ' Only WdZuAbgangMenge movements that are not simulated count toward intake.
            If WDMenge Is Nothing Then Continue For
            If WDMenge.Simuliert Then Continue For

            Dim WD As WirtschaftsDuenger = TryCast(Z.Mittel, WirtschaftsDuenger)
            If WD Is Nothing Then Continue For

            ' Types with Id below -1, -998 and -999 among them, are left out of intake totals and
            ' of DungListe.
            If WD.WirtschaftsduengerTyp.Id < -1 Then Continue For
            ' Nutrients are content times quantity; e.g. NGehalt 4 and Menge 100 add 400 to
            ' Aufnahme.N.
            Me.JahresWert.Aufnahme.N += WD.NGehalt * Z.Menge
            Me.JahresWert.Aufnahme.P += WD.PGehalt * Z.Menge
            Me.JahresWert.Aufnahme.K += WD.KGehalt * Z.Menge

            ' One VmZuAbgang per fertiliser; repeated deliveries of the same fertiliser add their
            ' Menge to it.
            If Not DungListe.ContainsKey(WD) Then
                Dim VM = New Datenmodel.SharedTypes.DungJahr.VmZuAbgang() With {.Mittel = WD}
                DungListe.Add(WD, VM)
            End If

            Dim DV As Datenmodel.SharedTypes.DungJahr.VmZuAbgang = DungListe(WD)
            DV.Menge += Z.Menge
        Next

        'Abgänge
        Dim aDungListe = New Dictionary(Of BetriebsmittelElementMaster, Datenmodel.SharedTypes.DungJahr.VmZuAbgang)

        ' Output: same year and item filter with the current farm as supplier; here simulated
        ' movements and plain ZuAbgangMenge rows are counted too.
        For Each Z As ZuAbgangMenge In (From A As ZuAbgangMenge In Me.DModell.Betriebsmittel.ZuAbGaenge.BewegungsListe.Values Where A.Anzeigen _
             AndAlso A.Datum.Year = Me.DModell.AktuellesJahr _
             And A.Lieferant Is Me.DModell.AktuellerBetrieb AndAlso TypeOf A.Mittel Is WirtschaftsDuenger)
            ' WDMenge is Nothing when the delivery is not a WdZuAbgangMenge; then the contents of
            ' the fertiliser itself are used.
            Dim WDMenge = TryCast(Z, WdZuAbgangMenge)
            Dim WD As WirtschaftsDuenger = TryCast(Z.Mittel, WirtschaftsDuenger)
            If WD Is Nothing Then Continue For

            ' Id -999 movements are dropped from both the output totals and AbgangsListe.
            If WD.WirtschaftsduengerTyp.Id = -999 Then Continue For 'sonstige
            ' For Id -998 fertilisers whose master N plus P is zero, the contents stored on the
            ' movement are used; e.g. movement NGehalt 5 and Menge 20 add 100 to Abgabe.N. Without
            ' a WdZuAbgangMenge the master contents apply.
            If WD.WirtschaftsduengerTyp.Id = -998 AndAlso WD.NGehalt + WD.PGehalt = 0 AndAlso WDMenge IsNot Nothing Then
                Me.JahresWert.Abgabe.N += WDMenge.NGehalt * Z.Menge
                Me.JahresWert.Abgabe.P += WDMenge.PGehalt * Z.Menge
                Me.JahresWert.Abgabe.K += WDMenge.KGehalt * Z.Menge
            Else
                Me.JahresWert.Abgabe.N += WD.NGehalt * Z.Menge
                Me.JahresWert.Abgabe.P += WD.PGehalt * Z.Menge
                Me.JahresWert.Abgabe.K += WD.KGehalt * Z.Menge
            End If


            Dim DV As Datenmodel.SharedTypes.DungJahr.VmZuAbgang = New Datenmodel.SharedTypes.DungJahr.VmZuAbgang()
            ' Output quantities are grouped per fertiliser in their own dictionary, so
            ' AbgangsListe and ZugangsListe stay separate.
            If Not aDungListe.ContainsKey(WD) Then
                Dim VM = New Datenmodel.SharedTypes.DungJahr.VmZuAbgang() With {.Mittel = WD}
                DV = VM
                aDungListe.Add(WD, DV)
            Else
                DV = aDungListe(WD)
            End If

            DV.Menge += Z.Menge
        Next
        Me.JahresWert.AbgangsListe = aDungListe.Values.ToList()
        ' Collective bookings are selected by the year of FirstDate, independent of the field's
        ' harvest year.
        Dim SammelListe = From S As Sammelbuchung In Me.DModell.Buchungen.Sammelbuchungen.SammelbuchungsListe.Values _
                          Where S.Anzeigen _
                          AndAlso S.FirstDate.Year = Me.DModell.AktuellesJahr

        ' Maps a field, or the Vorschlag of a follow-up field, to the VmJahresSchlag collecting
        ' it, so several fields can share one entry.
        Dim SchlagDicionary = New Dictionary(Of Schlag, VmJahresSchlag)()
        For Each Sammel As Sammelbuchung In SammelListe
            For Each Z As BuchungsZuordnung In Sammel.Zuordnungen
                ' Only visible assignments to visible fields of the current farm are grouped;
                ' others are skipped together with their details.
                If Z.Schlag.Betrieb Is Me.DModell.AktuellerBetrieb AndAlso Z.Anzeigen AndAlso
                    Z.Schlag.Anzeigen Then
                    'Schlag gefunden

                    Dim v As VmJahresSchlag = Nothing
                    ' A main-use field of the current harvest year gets its own entry, keyed by
                    ' itself and reused for later bookings on it.
                    If Z.Schlag.Erntejahr = Me.DModell.AktuellesJahr AndAlso Z.Schlag.NutzNummer = 0 Then

                        If Not SchlagDicionary.ContainsKey(Z.Schlag) Then
                            v = New VmJahresSchlag() With {.Parent = Me}
                            Me.JahresSchlaege.Add(v)
                            v.Schlaege.Add(Z.Schlag)
                            SchlagDicionary.Add(Z.Schlag, v)
                        Else
                            v = SchlagDicionary(Z.Schlag)
                            If Not v.Schlaege.Contains(Z.Schlag) Then
                                v.Schlaege.Add(Z.Schlag)
                            End If
                        End If
                    Else
                        ' Other fields (another harvest year or a secondary use) join an entry
                        ' whose field list already holds their Vorschlag, and are then keyed
                        ' themselves.
                        If Not SchlagDicionary.ContainsKey(Z.Schlag) Then
                            Dim Flag = False
                            For Each sz In SchlagDicionary.Values
                                If sz.Schlaege.Contains(Z.Schlag.Vorschlag) Then
                                    sz.Schlaege.Add(Z.Schlag)
                                    v = sz
                                    SchlagDicionary.Add(Z.Schlag, sz)
                                    Flag = True
                                    Exit For
                                End If
                            Next
                            ' If no entry holds the Vorschlag, the entry keyed by the Vorschlag is
                            ' reused, or a new one is keyed by it so later fields with the same
                            ' Vorschlag land there. A field without Vorschlag leaves v as Nothing.
                            If Not Flag Then
                                'Kein Haupteigänger gefunden
                                If Z.Schlag.Vorschlag IsNot Nothing Then
                                    'Ja es ist ein untergeordneter 
                                    If SchlagDicionary.ContainsKey(Z.Schlag.Vorschlag) Then
                                        v = SchlagDicionary(Z.Schlag.Vorschlag)
                                        If Not v.Schlaege.Contains(Z.Schlag) Then
                                            v.Schlaege.Add(Z.Schlag)
                                        End If
                                    Else
                                        v = New VmJahresSchlag() With {.Parent = Me}
                                        Me.JahresSchlaege.Add(v)
                                        v.Schlaege.Add(Z.Schlag)
                                        If Z.Schlag.Vorschlag Is Nothing Then
                                            SchlagDicionary.Add(Z.Schlag, v)
                                        Else
                                            SchlagDicionary.Add(Z.Schlag.Vorschlag, v)
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            v = SchlagDicionary(Z.Schlag)
                        End If
                    End If
                    ' Fallback for a field with neither its own key nor a Vorschlag: it gets a new
                    ' entry keyed by itself.
                    If v Is Nothing Then
                        v = New VmJahresSchlag() With {.Parent = Me}
                        Me.JahresSchlaege.Add(v)
                        v.Schlaege.Add(Z.Schlag)
                        If Z.Schlag.Vorschlag Is Nothing Then
                            SchlagDicionary.Add(Z.Schlag, v)
                        Else
                            SchlagDicionary.Add(Z.Schlag.Vorschlag, v)
                        End If
                    End If
                    ' Each qualifying detail is copied once per matching assignment with that
                    ' assignment and field; a booking on three fields yields three detail items.
                    For Each d As BuchungsDetailElementMaster In Sammel.Details
                        ' A detail qualifies if its item is an on-farm fertiliser or an organic
                        ' mineral fertiliser, or if the booking lies in the on-farm fertiliser
                        ' area whatever the item.
                        If TypeOf d.Mittel Is WirtschaftsDuenger Or _
                            (TypeOf d.Mittel Is MineralDuenger AndAlso (DirectCast(d.Mittel, MineralDuenger)).Organisch) Or
                            Sammel.Bereich = BuchungsBereich.Wirtschaftsdünger Then
                            Dim NewItem As VmDungDetailJahr = New VmDungDetailJahr _
                                   With {.Mittel = d.Mittel, .Zuordnung = Z, .Menge = d.Menge, .Schlag = Z.Schlag}
                            v.DungDetails.Add(NewItem)
                        End If
                    Next
                End If
            Next
        Next
        ' Bewerten runs before the totals below, which read each entry's DInfo and RefSchlag.
        For Each v In Me.JahresSchlaege
            v.Bewerten()

            For Each d In v.DungDetails
                If d.Mittel Is Nothing Then Continue For
                If Not DungListe.ContainsKey(d.Mittel) Then
                    DungListe.Add(d.Mittel, New Datenmodel.SharedTypes.DungJahr.VmZuAbgang With {.Mittel = d.Mittel})
                End If
                Dim TVB As Datenmodel.SharedTypes.DungJahr.VmZuAbgang = DungListe(d.Mittel)
                ' Amount is Menge times the assignment's Einsatzflaeche, e.g. 20 and 5 ha give
                ' 100; it counts as planned when the booking status is Planung and as spread
                ' otherwise.
                If d.Zuordnung.Sammelbuchung.Status = BuchungsStatus.Planung Then
                    TVB.Geplant += d.Menge * d.Zuordnung.Einsatzflaeche
                Else
                    TVB.Ausgebracht += d.Menge * d.Zuordnung.Einsatzflaeche
                End If

            Next

        Next

        ' Only fertilisers with received quantity enter ZugangsListe; those only planned or spread
        ' keep Menge 0 and are left out although their entries hold amounts.
        For Each Z In DungListe.Values
            If Z.Menge > 0 Then
                Me.JahresWert.ZugangsListe.Add(Z)
            End If
        Next


        ' Jahresstart
        Dim LALW = From LWM In Me.DModell.Betriebsmittel.JahresStartMengen.StartMengen.Values _
                   Where LWM.Anzeigen _
                   AndAlso LWM.Betrieb Is Me.DModell.AktuellerBetrieb _
                   AndAlso LWM.Jahr = Me.DModell.AktuellesJahr _
                   AndAlso TypeOf LWM.Mittel Is WirtschaftsDuenger
        ' Start quantities without Menge are skipped. Types 1, 2, 3, 5 and 6 count as yearly
        ' production, type 4 both as production and as calculated grazing; other types are
        ' ignored.
        For Each JS In LALW
            Dim Duenger = TryCast(JS.Mittel, WirtschaftsDuenger)
            If Not Duenger Is Nothing AndAlso JS.Menge IsNot Nothing Then
                Select Case Duenger.WirtschaftsduengerTyp.Id
                    Case 1, 2, 3, 5, 6
                        Me.JahresWert.JahresAnfall.N += Duenger.NGehalt * JS.Menge
                        Me.JahresWert.JahresAnfall.P += Duenger.PGehalt * JS.Menge
                        Me.JahresWert.JahresAnfall.K += Duenger.KGehalt * JS.Menge

                    Case 4
                        Me.JahresWert.WeideErrechnet.N += Duenger.NGehalt * JS.Menge
                        Me.JahresWert.WeideErrechnet.P += Duenger.PGehalt * JS.Menge
                        Me.JahresWert.WeideErrechnet.K += Duenger.KGehalt * JS.Menge
                        Me.JahresWert.JahresAnfall.N += Duenger.NGehalt * JS.Menge
                        Me.JahresWert.JahresAnfall.P += Duenger.PGehalt * JS.Menge
                        Me.JahresWert.JahresAnfall.K += Duenger.KGehalt * JS.Menge

                End Select
            End If
        Next

        ' DInfo values are per hectare and are multiplied by RefSchlag.Flaeche; e.g. 100 N on a 10
        ' ha field adds 1000.
        Me.JahresWert.Ausgberacht.N = (From D As VmJahresSchlag In Me.JahresSchlaege Select
                                      D.DInfo.RealN * D.RefSchlag.Flaeche).Sum()
        Me.JahresWert.Ausgberacht.P = (From D As VmJahresSchlag In Me.JahresSchlaege Select
                                      D.DInfo.RealP * D.RefSchlag.Flaeche).Sum()
        Me.JahresWert.Ausgberacht.K = (From D As VmJahresSchlag In Me.JahresSchlaege Select
                                      D.DInfo.RealK * D.RefSchlag.Flaeche).Sum()
        Me.JahresWert.Geplant.N = (From D As VmJahresSchlag In Me.JahresSchlaege Select
                                      D.DInfo.PlanN * D.RefSchlag.Flaeche).Sum()
        Me.JahresWert.Geplant.P = (From D As VmJahresSchlag In Me.JahresSchlaege Select
                                      D.DInfo.PlanP * D.RefSchlag.Flaeche).Sum()
        Me.JahresWert.Geplant.K = (From D As VmJahresSchlag In Me.JahresSchlaege Select
                                      D.DInfo.PlanK * D.RefSchlag.Flaeche).Sum()

        ' Grazing values are summed as they are, without an area factor.
        Me.JahresWert.WeideReal.N = (From D As VmJahresSchlag In Me.JahresSchlaege Select
                                     D.DInfo.WeideN).Sum()
        Me.JahresWert.WeideReal.P = (From D As VmJahresSchlag In Me.JahresSchlaege Select
                                     D.DInfo.WeideP).Sum()
        Me.JahresWert.WeideReal.K = (From D As VmJahresSchlag In Me.JahresSchlaege Select
                                     D.DInfo.WeideK).Sum()
        ' The larger grazing N picks the whole triple, P and K included; e.g. real 300 against
        ' calculated 250 selects WeideReal, and Weide then refers to that same object.
        If Me.JahresWert.WeideReal.N > Me.JahresWert.WeideErrechnet.N Then
            Me.JahresWert.Weide = Me.JahresWert.WeideReal
        Else
            Me.JahresWert.Weide = Me.JahresWert.WeideErrechnet
        End If
        ' Grazing is shown only when the chosen N is nonzero.
        Me.JahresWert.WeideZeigen = Me.JahresWert.Weide.N <> 0


        ' Available nutrients are production plus intake minus output; e.g. 5000 + 1000 - 500 =
        ' 5500 N.
        Me.JahresWert.Verfuegbar.N = Me.JahresWert.JahresAnfall.N + Me.JahresWert.Aufnahme.N - Me.JahresWert.Abgabe.N
        Me.JahresWert.Verfuegbar.P = Me.JahresWert.JahresAnfall.P + Me.JahresWert.Aufnahme.P - Me.JahresWert.Abgabe.P
        Me.JahresWert.Verfuegbar.K = Me.JahresWert.JahresAnfall.K + Me.JahresWert.Aufnahme.K - Me.JahresWert.Abgabe.K

        ' Continuing the example, 5500 - 3000 spread - 1000 planned - 300 grazing = 1200 N. Type 4
        ' start quantities thus appear in production and, if chosen, again as Weide.
        Me.JahresWert.Saldo.N = Me.JahresWert.Verfuegbar.N - Me.JahresWert.Ausgberacht.N - Me.JahresWert.Geplant.N - Me.JahresWert.Weide.N
        Me.JahresWert.Saldo.P = Me.JahresWert.Verfuegbar.P - Me.JahresWert.Ausgberacht.P - Me.JahresWert.Geplant.P - Me.JahresWert.Weide.P
        Me.JahresWert.Saldo.K = Me.JahresWert.Verfuegbar.K - Me.JahresWert.Ausgberacht.K - Me.JahresWert.Geplant.K - Me.JahresWert.Weide.K

        ' Double division: with DuengeFlaeche 0 these become Infinity or NaN instead of throwing.
        ' Example: 4600 spread N plus 0 grazing over 46 ha gives NrealHA 100.
        Me.NrealHA = (Me.JahresWert.Ausgberacht.N + Me.JahresWert.Weide.N) / Me.DuengeFlaeche
        Me.NplanHA = Me.JahresWert.Geplant.N / Me.DuengeFlaeche
        Me.NgesHA = (Me.JahresWert.Ausgberacht.N + Me.JahresWert.Geplant.N + Me.JahresWert.Weide.N) / Me.DuengeFlaeche
        Me.NausRealHA = Me.JahresWert.Ausgberacht.N / Me.DuengeFlaeche
        Me.NausPlanHA = Me.JahresWert.Geplant.N / Me.DuengeFlaeche
        Me.NausGesHA = (Me.JahresWert.Ausgberacht.N + Me.JahresWert.Geplant.N) / Me.DuengeFlaeche
        Me.NweideHA = Me.JahresWert.Weide.N / Me.DuengeFlaeche


        ' One group per distinct main culture of the entries' first use, ordered by culture name;
        ' entries without Nutzung1 or main culture do not appear.
        Dim List = From K As VmJahresSchlag In Me.JahresSchlaege Where K.Nutzung1 IsNot Nothing AndAlso
                       K.Nutzung1.Hauptkultur IsNot Nothing
                   Order By K.Nutzung1.Hauptkultur.Name
                   Group By K.Nutzung1.Hauptkultur Into Group = Group

        ' The [Alle] entry is set as current culture, which installs the filter and refreshes
        ' SchlagView now that JahresSchlaege is filled; it stays first in KulturListe.
        Me.AktuelleKultur = New Datenmodel.GrundDaten.Kulturen.Kultur(Nothing) With {.Name = "[Alle]"}
        Me.KulturListe.Add(Me.AktuelleKultur)
        For Each Element In List
            If Element.Hauptkultur IsNot Nothing Then
                Me.KulturListe.Add(Element.Hauptkultur)
            End If
        Next

        ' Sorts the view by the field number of each entry's reference field, given as a property
        ' path string.
        Me.SchlagView.SortDescriptions.Add(New ComponentModel.SortDescription("RefSchlag.SchlagNr", ComponentModel.ListSortDirection.Ascending))


    End Sub

End Class
End Namespace
