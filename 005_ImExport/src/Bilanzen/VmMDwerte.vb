' Builds the mineral-fertilizer part of a balance: a filterable picker holding every fertilizer in
' the model, and a list of used VmMDjahr rows that JahreswerteEintragen fills for one year. It
' fills them from the current farm's bookings, start stocks, purchases and deliveries. Rows built
' by JahreswerteEintragen pass through MDeintragen, which collects them in MDMap and ties each
' row's ZustandGeändert event to MDCkeck. MDCkeck turns the rows' quantity states into MDOK, which
' DatenOK exposes and recomputes lazily. Picker ticks reach the used list through each VmDuenger's
' Anwenden event and MDAuswahl.
Imports System.ComponentModel
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Buchen

Namespace Bilanzen


Public Class VmMDwerte
    Inherits BilanzDetailMaster

    ''' <summary>
    ''' Holds one wrapper per fertilizer in the model's MDListe, built once in the constructor;
    ''' fertilizers with an empty Id are left out.
    ''' </summary>
    Public Property MDungerListe As New List(Of VmDuenger)
    ''' <summary>
    ''' View over the picker list; its filter is set through AlleDuengerZeigen and it is sorted by
    ''' fertilizer name.
    ''' </summary>
    Public Property MDungView As New ListCollectionView(MDungerListe)

    ''' <summary>
    ''' Set only while the DatenOK getter runs MDCkeck, so that check neither raises DatenOK change
    ''' notification nor calls Parent.DatenPrüfen from inside the getter.
    ''' </summary>
    Dim LokalePrüfen As Boolean

    ''' <summary>
    ''' Valid when no fertilizer is used or Stoffstrombilanz is off; otherwise MDCkeck reruns only
    ''' while MDOK is False, and later reads return the cached result until MDCkeck runs again or
    ''' JahreswerteEintragen resets it.
    ''' </summary>
    Public Overrides ReadOnly Property DatenOK As Boolean
        Get
            If VerwendeteMineralduengeListe.Count = 0 Then
                Return True
            ElseIf Not Parent.DModell.AktuelleSettings.Stoffstrombilanz Then
                Return True
            Else
                If Not MDOK Then
                    LokalePrüfen = True
                    Call MDCkeck()
                    LokalePrüfen = False
                End If
                Return MDOK
            End If
        End Get
    End Property

    Public Property VerwendeteMineralduengeListe As Collections.ObjectModel.ObservableCollection(Of VmMDjahr) = New Collections.ObjectModel.ObservableCollection(Of VmMDjahr)
    Public Property VerwendeteMDView As New ListCollectionView(VerwendeteMineralduengeListe)
    ''' <summary>
    ''' Setting the flag also reassigns the view's Filter, which makes the ListCollectionView
    ''' evaluate every item again; with False only fertilizers whose Anzeigen is set stay visible.
    ''' </summary>
    Public Property AlleDuengerZeigen As Boolean
        Get
            Return Me._AlleDuengerZeigen
        End Get
        Set(ByVal Value As Boolean)
            Me._AlleDuengerZeigen = Value
            MDFilter.Alle = Value
            MDungView.Filter = New Predicate(Of Object)(AddressOf MDFilter.Filter)
        End Set
    End Property

    Private _AlleDuengerZeigen As Boolean
    Public Sub New()

        VerwendeteMDView.SortDescriptions.Add(New SortDescription("Duenger.Name", ListSortDirection.Ascending))
        For Each Mittel As Datenmodel.Betriebsmittel.MineralDuenger In DModell.Betriebsmittel.Mineralduenger.MDListe.Values
            If Mittel.Id = System.Guid.Empty Then Continue For
            Dim xDuenger As New VmDuenger(Mittel)
            ' Each picker entry forwards its Anwenden event to MDAuswahl, so ticking a fertilizer
            ' adds or removes a row in the used list.
            AddHandler xDuenger.Anwenden, AddressOf MDAuswahl
            MDungerListe.Add(xDuenger)
        Next
        ' Assigned through the property rather than the field, so that the initial filter is
        ' installed on MDungView.
        Me.AlleDuengerZeigen = False
        VerwendeteMDView.SortDescriptions.Add(New SortDescription("Duenger.Name", ListSortDirection.Ascending))
        MDungView.SortDescriptions.Add(New SortDescription("Duenger.Name", ListSortDirection.Ascending))
    End Sub

    Private Sub MDAuswahl(MD As Datenmodel.Betriebsmittel.MineralDuenger, Value As Boolean)

        If Value Then
            ' This row goes into the used list only; MDMap is not touched.
            Dim MDe As New VmMDjahr
            MDe.Duenger = MD
            VerwendeteMineralduengeListe.Add(MDe)
        Else
            ' Removes the first row whose Duenger is this same object; when none matches,
            ' FirstOrDefault yields Nothing and Remove leaves the collection unchanged.
            VerwendeteMineralduengeListe.Remove(VerwendeteMineralduengeListe.FirstOrDefault(Function(Dü) Dü.Duenger Is MD))
        End If


    End Sub
    ''' <summary>
    ''' Decides picker visibility: items that are not VmDuenger are hidden, and with Alle False so
    ''' are fertilizers whose Anzeigen is not set.
    ''' </summary>
    Private Class MineralDFilter
        Public Alle As Boolean
        Public Function Filter(item As Object) As Boolean
            Dim DM = TryCast(item, VmDuenger)
            If DM IsNot Nothing Then
                If Alle Then
                    Return True
                ElseIf DM.Duenger.Anzeigen Then
                    Return True
                End If
            End If
            Return False
        End Function
    End Class

    ''' <summary>
    ''' One instance serves every filter call; its Alle flag mirrors AlleDuengerZeigen.
    ''' </summary>
    Private MDFilter As New MineralDFilter
    ''' <summary>
    ''' Collects one row per fertilizer while JahreswerteEintragen runs; cleared at its start.
    ''' </summary>
    Private MDMap As New Dictionary(Of MineralDuenger, VmMDjahr)
    ''' <summary>
    ''' Copied into each new row by MDeintragen.
    ''' </summary>
    Private IstHalbJahr As Boolean
    ''' <summary>
    ''' Rebuilds the used rows from scratch in a fixed order: own applications, partner
    ''' applications, per-field applications, start stock, purchases, then deliveries. Each pass
    ''' finds or creates a fertilizer's row in MDMap and fills one quantity. With Halbjahr, the
    ''' period for year J runs from month 7 of J−1 through month 6 of J; otherwise it is calendar
    ''' year J.
    ''' </summary>
    Public Overrides Sub JahreswerteEintragen(Jahr As Integer, Halbjahr As Boolean)
        ' Set first because MDeintragen copies it into every row built below.
        IstHalbJahr = Halbjahr
        VerwendeteMineralduengeListe.Clear()
        ' Every picker entry is unticked here, before MDeintragen touches the fertilizers that
        ' reappear.
        For Each MD As VmDuenger In MDungerListe
            MD.Verwenden = False
        Next
        MDMap.Clear()
        Dim gefilterteZuordnugen As List(Of BuchungsZuordnung) = Nothing
        ' Own bookings are visible assignments on fields of the current farm inside the period.
        ' For example, in half-year mode a booking in month 8 of J−1 counts and one in month 7 of
        ' J does not.
        If Halbjahr Then
            gefilterteZuordnugen = (From Z In Me.DModell.Buchungen.BuchungsZuordnungen.BuchungsZuordnungsListe.Values
                                    Where Z.Anzeigen AndAlso Z.Schlag.Betrieb Is DModell.AktuellerBetrieb AndAlso ((Z.Datum.Year = Jahr - 1 AndAlso Z.Datum.Month > 6) OrElse (Z.Datum.Year = Jahr AndAlso Z.Datum.Month < 7))).ToList
        Else
            gefilterteZuordnugen = (From Z In Me.DModell.Buchungen.BuchungsZuordnungen.BuchungsZuordnungsListe.Values
                                    Where Z.Anzeigen AndAlso Z.Schlag.Betrieb Is DModell.AktuellerBetrieb AndAlso Z.Datum.Year = Jahr).ToList
        End If
        For Each Zuodnung As BuchungsZuordnung In gefilterteZuordnugen
            If Zuodnung.Sammelbuchung.Anzeigen Then
                For Each buchungsDetail As BuchungsDetailElementMaster In Zuodnung.Sammelbuchung.Details
                    ' A detail counts only when its Mittel is a MineralDuenger and both the
                    ' collective booking and the detail are visible.
                    If TypeOf buchungsDetail.Mittel Is MineralDuenger AndAlso buchungsDetail.Anzeigen Then
                        Dim Mimi As VmMDjahr
                        If Not MDMap.ContainsKey(buchungsDetail.Mittel) Then
                            Mimi = MDeintragen(buchungsDetail.Mittel, MDMap)
                            ' Started at 0 so that the += below adds to a number rather than to an
                            ' unset value.
                            Mimi.AusbringMengeJahr = 0
                        Else
                            Mimi = MDMap(buchungsDetail.Mittel)
                        End If
                        ' The amount is GrundMenge × Einsatzflaeche × Faktor; for example, 2 × 5 ×
                        ' 1 adds 10 to the fertilizer's yearly amount.
                        Mimi.AusbringMengeJahr += buchungsDetail.GrundMenge * Zuodnung.Einsatzflaeche * Zuodnung.Faktor
                    End If
                Next
            End If
        Next
        ' Fremde Ausbringung aufnehmen
        If DModell.ProgrammConfig.Mutibetrieb Then
            ' Runs only with Mutibetrieb. It makes the same walk over assignments on fields of
            ' other farms and sums the result separately into AusbringungPartnerBetrieb.
            Dim PartnerBuchungsZuordnung As List(Of BuchungsZuordnung) = Nothing
            If Halbjahr Then
                PartnerBuchungsZuordnung =
                (From Z In Me.DModell.Buchungen.BuchungsZuordnungen.BuchungsZuordnungsListe.Values
                 Where Z.Anzeigen AndAlso Not Z.Schlag.Betrieb Is DModell.AktuellerBetrieb AndAlso ((Z.Datum.Year = Jahr - 1 AndAlso Z.Datum.Month > 6) OrElse (Z.Datum.Year = Jahr AndAlso Z.Datum.Month < 7))).ToList
            Else
                PartnerBuchungsZuordnung =
                (From Z In Me.DModell.Buchungen.BuchungsZuordnungen.BuchungsZuordnungsListe.Values
                 Where Z.Anzeigen AndAlso Not Z.Schlag.Betrieb Is DModell.AktuellerBetrieb AndAlso Z.Datum.Year = Jahr).ToList
            End If
            For Each Zuodnung As BuchungsZuordnung In PartnerBuchungsZuordnung
                If Zuodnung.Sammelbuchung.Anzeigen Then
                    For Each buchungsDetail As BuchungsDetailElementMaster In Zuodnung.Sammelbuchung.Details
                        If TypeOf buchungsDetail.Mittel Is MineralDuenger AndAlso buchungsDetail.Anzeigen Then
                            Dim Mimi As VmMDjahr
                            If Not MDMap.ContainsKey(buchungsDetail.Mittel) Then
                                Mimi = MDeintragen(buchungsDetail.Mittel, MDMap)
                                Mimi.AusbringungPartnerBetrieb = 0
                            Else
                                Mimi = MDMap(buchungsDetail.Mittel)
                            End If
                            Mimi.AusbringungPartnerBetrieb += buchungsDetail.GrundMenge * Zuodnung.Einsatzflaeche * Zuodnung.Faktor
                        End If
                    Next
                End If
            Next
        End If
        ' Ausbringungen für besondere Verarbeitungen  aufnehmen (Ändern mit Sprandmitteln )
        'VerarbeitungsBuchungen
        Dim SchlagMimis = (From S In Me.DModell.Grunddaten.Schlaege.SchlagListe.Values
                       Where S.Anzeigen AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Erntejahr = Jahr
                       Select S)

        ' Fields are chosen by Erntejahr rather than by booking date, and all assignments of each
        ' field are walked, so bookings outside the period can count here.
        For Each Slag In SchlagMimis
            For Each Zuordnung As BuchungsZuordnung In Slag.BuchungsZuordnungen.Values
                If Zuordnung.Sammelbuchung.Anzeigen Then
                    For Each buchungsDetail As BuchungsDetailElementMaster In Zuordnung.Sammelbuchung.Details
                        If TypeOf buchungsDetail.Mittel Is MineralDuenger AndAlso buchungsDetail.Anzeigen Then

                            Dim Mimi As VmMDjahr
                            If Not MDMap.ContainsKey(buchungsDetail.Mittel) Then
                                Mimi = MDeintragen(buchungsDetail.Mittel, MDMap)
                                Mimi.AusbringMengeKultur = 0
                            Else
                                Mimi = MDMap(buchungsDetail.Mittel)
                            End If
                            ' Rows created by the earlier passes never set AusbringMengeKultur,
                            ' and adding to an unset nullable would leave it unset, so it is
                            ' zeroed first.
                            If Mimi.AusbringMengeKultur Is Nothing Then Mimi.AusbringMengeKultur = 0
                            ' Uses Dichte in place of Faktor; for example, GrundMenge 2 × area 5 ×
                            ' Dichte 1.2 gives 12.
                            Mimi.AusbringMengeKultur += buchungsDetail.GrundMenge * Zuordnung.Einsatzflaeche * DirectCast(buchungsDetail.Mittel, MineralDuenger).Dichte
                        End If

                    Next
                End If
            Next
        Next
        ' Stapel der Startmengen und der Zugänge aufnehmen
        If Halbjahr Then

            ' Half-year only. A separate map computes the stock carried into month 7 of J−1 from
            ' the start stock of J−1, purchases in months 1–6 of J−1 and applications in that
            ' span; its rows never enter the used list themselves.
            Dim MDStartMengen As New Dictionary(Of MineralDuenger, VmMDjahr)


            Dim StartMengenListe = (From S In DModell.Betriebsmittel.JahresStartMengen.StartMengen.Values
                                    Where S.Anzeigen AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Jahr = Jahr - 1 AndAlso TypeOf S.Mittel Is MineralDuenger)

            For Each StartMenge In StartMengenListe
                If Not MDStartMengen.ContainsKey(StartMenge.Mittel) Then
                    MDeintragen(StartMenge.Mittel, MDStartMengen)
                End If
                If StartMenge.Menge > 0 Then
                    ' Converted by the dosing-unit factor when one is set; for example, Menge 100
                    ' with Faktor 0.5 gives 50. Non-positive amounts leave StartMenge unset.
                    MDStartMengen(StartMenge.Mittel).StartMenge = If(StartMenge.Mittel.DosierEH Is Nothing, StartMenge.Menge, StartMenge.Menge * StartMenge.Mittel.DosierEH.Faktor)
                End If
            Next

            Dim ZukaufMengen = From Z In DModell.Betriebsmittel.ZuAbGaenge.BewegungsListe.Values
                               Where Z.Anzeigen AndAlso Z.Aufnehmer Is DModell.AktuellerBetrieb AndAlso
                           (Z.Datum.Year = Jahr - 1 AndAlso Z.Datum.Month < 7) AndAlso TypeOf Z.Mittel Is MineralDuenger
                               Select Z

            ' Purchases are grouped per fertilizer and summed, and each sum replaces ZukaufMenge.
            For Each GrupNoZugang In (From Z In ZukaufMengen Group By Mittel = Z.Mittel Into Group, GMenge = Sum(Z.GrundMenge)).ToList
                If TypeOf GrupNoZugang.Mittel Is MineralDuenger Then
                    Dim zukaufMimi As VmMDjahr
                    If Not MDStartMengen.ContainsKey(GrupNoZugang.Mittel) Then
                        zukaufMimi = MDeintragen(GrupNoZugang.Mittel, MDStartMengen)
                    Else
                        zukaufMimi = MDStartMengen(GrupNoZugang.Mittel)
                    End If
                    zukaufMimi.ZukaufMenge = GrupNoZugang.GMenge
                End If
            Next

            ' direkte Ausbringung  aufnehmen
            gefilterteZuordnugen = (From Z In Me.DModell.Buchungen.BuchungsZuordnungen.BuchungsZuordnungsListe.Values
                                    Where Z.Anzeigen AndAlso Z.Schlag.Betrieb Is DModell.AktuellerBetrieb AndAlso
                                (Z.Datum.Year = Jahr - 1 AndAlso Z.Datum.Month < 7)).ToList
            For Each Zuodnung As BuchungsZuordnung In gefilterteZuordnugen
                If Zuodnung.Sammelbuchung.Anzeigen Then
                    For Each buchungsDetail As BuchungsDetailElementMaster In Zuodnung.Sammelbuchung.Details
                        If TypeOf buchungsDetail.Mittel Is MineralDuenger AndAlso buchungsDetail.Anzeigen Then
                            ' Applications count only for fertilizers that already hold a start
                            ' stock or purchase in this map.
                            If Not MDStartMengen.ContainsKey(buchungsDetail.Mittel) Then Continue For
                            Dim Mimi = MDStartMengen(DirectCast(buchungsDetail.Mittel, MineralDuenger))
                            Mimi.AusbringMengeJahr += buchungsDetail.GrundMenge * Zuodnung.Einsatzflaeche * Zuodnung.Faktor
                        End If
                    Next
                End If
            Next

            For Each StartWert In MDStartMengen.Values
                ' Rows with neither a positive start stock nor any purchase are skipped.
                If StartWert.StartMenge > 0 OrElse StartWert.ZukaufMenge.HasValue Then
                    ' Carried stock is start plus purchase minus AusMenge, with missing values
                    ' taken as 0. For example, 50 + 30 − 60 = 20 becomes the StartMenge of the
                    ' year's row, and a result of 0 adds nothing.
                    Dim SMenge As Double = (If(StartWert.StartMenge, 0) + If(StartWert.ZukaufMenge, 0)) - If(StartWert.AusMenge, 0)
                    If SMenge = 0 Then Continue For
                    Dim xMDe As VmMDjahr
                    If Not MDMap.ContainsKey(StartWert.Duenger) Then
                        xMDe = MDeintragen(StartWert.Duenger, MDMap)
                    Else
                        xMDe = MDMap(StartWert.Duenger)
                    End If
                    xMDe.StartMenge = SMenge
                End If
            Next
        Else
            'StartMengen aufnehmen
            Dim StartMengenListe = (From S In DModell.Betriebsmittel.JahresStartMengen.StartMengen.Values
                                    Where S.Anzeigen AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Jahr = Jahr AndAlso TypeOf S.Mittel Is MineralDuenger)
            ' Whole year: the start stock recorded for J itself goes straight into MDMap, with the
            ' same unit conversion.
            For Each StartMenge In StartMengenListe
                If Not MDMap.ContainsKey(StartMenge.Mittel) Then
                    MDeintragen(StartMenge.Mittel, MDMap)
                End If
                If StartMenge.Menge > 0 Then
                    MDMap(StartMenge.Mittel).StartMenge = If(StartMenge.Mittel.DosierEH Is Nothing, StartMenge.Menge, StartMenge.Menge * StartMenge.Mittel.DosierEH.Faktor)
                End If
            Next


        End If
        ' Zukäufe aufnehmen
        Dim ZukaufGruppe As Object
        ' Purchases into the current farm (Aufnehmer) within the period are summed per fertilizer.
        ' ZukaufGruppe is typed Object, so the loop reads Mittel and GMenge late-bound.
        If Halbjahr Then
            Dim ZugangsMengen = From Z In DModell.Betriebsmittel.ZuAbGaenge.BewegungsListe.Values
                                Where Z.Anzeigen AndAlso Z.Aufnehmer Is DModell.AktuellerBetrieb AndAlso
                              ((Z.Datum.Year = Jahr - 1 AndAlso Z.Datum.Month > 6) OrElse (Z.Datum.Year = Jahr AndAlso Z.Datum.Month < 7)) AndAlso TypeOf Z.Mittel Is MineralDuenger
                                Select Z
            ZukaufGruppe = (From Z In ZugangsMengen Group By Mittel = Z.Mittel Into Group, GMenge = Sum(Z.GrundMenge)).ToList
        Else
            ZukaufGruppe = (From Z In DModell.Betriebsmittel.ZuAbGaenge.BewegungsListe.Values
                            Where Z.Anzeigen AndAlso Z.Aufnehmer Is DModell.AktuellerBetrieb AndAlso Z.Datum.Year = Jahr AndAlso TypeOf Z.Mittel Is MineralDuenger
                            Group By Mittel = Z.Mittel Into Group, GMenge = Sum(Z.GrundMenge)).ToList
        End If
        For Each ZukaufEintrag In ZukaufGruppe
            If TypeOf ZukaufEintrag.Mittel Is MineralDuenger Then
                Dim zugangMimi As VmMDjahr
                If Not MDMap.ContainsKey(ZukaufEintrag.Mittel) Then
                    zugangMimi = MDeintragen(ZukaufEintrag.Mittel, MDMap)
                Else
                    zugangMimi = MDMap(ZukaufEintrag.Mittel)
                End If
                zugangMimi.ZukaufMenge = ZukaufEintrag.GMenge
            End If
        Next
        ' Abgaben aufnehmen
        Dim AliasGruppe As Object
        ' Deliveries out of the current farm (Lieferant) within the period are summed per
        ' fertilizer into AbgabeMenge; this query is not materialized and runs when the loop
        ' enumerates it.
        If Halbjahr Then
            Dim AbgabeMengen = From Z In DModell.Betriebsmittel.ZuAbGaenge.BewegungsListe.Values
                               Where Z.Anzeigen AndAlso Z.Lieferant Is DModell.AktuellerBetrieb AndAlso
                             ((Z.Datum.Year = Jahr - 1 AndAlso Z.Datum.Month > 6) OrElse (Z.Datum.Year = Jahr AndAlso Z.Datum.Month < 7)) AndAlso TypeOf Z.Mittel Is MineralDuenger
                               Select Z
            AliasGruppe = From Z In AbgabeMengen Group By Mittel = Z.Mittel Into Group, GMenge = Sum(Z.GrundMenge)
        Else
            AliasGruppe = From Z In DModell.Betriebsmittel.ZuAbGaenge.BewegungsListe.Values
                          Where Z.Anzeigen AndAlso Z.Lieferant Is DModell.AktuellerBetrieb AndAlso Z.Datum.Year = Jahr AndAlso TypeOf Z.Mittel Is MineralDuenger
                          Group By Mittel = Z.Mittel Into Group, GMenge = Sum(Z.GrundMenge)


        End If
        For Each GrupNoZugang In AliasGruppe
            If TypeOf GrupNoZugang.Mittel Is MineralDuenger Then
                Dim zukaufMimi As VmMDjahr
                If Not MDMap.ContainsKey(GrupNoZugang.Mittel) Then
                    zukaufMimi = MDeintragen(GrupNoZugang.Mittel, MDMap)
                Else
                    zukaufMimi = MDMap(GrupNoZugang.Mittel)
                End If
                zukaufMimi.AbgabeMenge = GrupNoZugang.GMenge
            End If
        Next

        ' Only rows whose Bewerten is True are listed; the others stay in MDMap only. Display
        ' order comes from the view's name sort.
        For Each MiMi In MDMap.Values
            Dim MDBewertung As Boolean = MiMi.Bewerten

            If MDBewertung Then
                VerwendeteMineralduengeListe.Add(MiMi)

            End If
        Next

        ' Resetting MDOK makes the next DatenOK read run MDCkeck against the new rows.
        MDOK = False
        OnPropertyChanged("DatenOK")
        Parent.DatenPrüfen()

    End Sub
    ''' <summary>
    ''' Creates the row and stores it in the given map, overwriting any entry for the same
    ''' fertilizer. It ties the row's ZustandGeändert event to MDCkeck and assigns Nothing to
    ''' Verwenden on the picker entry with the same Id, matched by Id rather than by reference.
    ''' </summary>
    Private Function MDeintragen(MD As MineralDuenger, MAP As Dictionary(Of MineralDuenger, VmMDjahr)) As VmMDjahr
        'Eintrag ab hier
        Dim MDB As New VmMDjahr()
        MDB.Duenger = MD
        MDB.HalbJahr = IstHalbJahr
        AddHandler MDB.ZustandGeändert, AddressOf MDCkeck
        MAP(MD) = MDB
        Dim xDünMi = MDungerListe.FirstOrDefault(Function(xDüMi) xDüMi.Duenger.Id = MD.Id)
        If xDünMi IsNot Nothing Then xDünMi.Verwenden = Nothing
        Return MDB
    End Function

    Dim MDOK As Boolean
    ''' <summary>
    ''' Fails when any used row reports ZugangZuwenig, or NurAusbringung without
    ''' ZugangGleichAusbringung, and stops at the first such row; with Stoffstrombilanz off it
    ''' always passes.
    ''' </summary>
    Private Sub MDCkeck()
        MDOK = True
        If DModell.AktuelleSettings.Stoffstrombilanz Then
            For Each v As VmMDjahr In VerwendeteMineralduengeListe
                If v.Mengenwert = VmMDjahr.MengenWerte.ZugangZuwenig OrElse
                    (v.Mengenwert = VmMDjahr.MengenWerte.NurAusbringung AndAlso Not v.ZugangGleichAusbringung) Then
                    MDOK = False
                    Exit For
                End If
            Next
        End If

        ' Skipped while called from the DatenOK getter, which returns the result itself.
        If Not LokalePrüfen Then
            OnPropertyChanged("DatenOK")
            Parent.DatenPrüfen()
        End If
    End Sub
    Public Overrides Sub TabAktivated()

    End Sub
    ''' <summary>
    ''' No per-column messages; validity is reported only through DatenOK.
    ''' </summary>
    Public Overrides Function ItemCheck(columnName As String) As String

        Return ""
    End Function
End Class
End Namespace
