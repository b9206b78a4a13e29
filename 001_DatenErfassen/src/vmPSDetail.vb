' Provides the view model for one plant-protection line of a booking. The user picks a product
' from a filtered, name-sorted list and picks its indications, then enters a dose, and the model
' derives price, stock, conditions, treatment-interval warnings and validation state. Assigning
' Daten seeds the reference indications and product filter, then assigns AktuellesMittel. That
' setter rebuilds the indication list and installs the indication filter, then recounts
' indications, recomputes stock and collects conditions. The two nested filter classes act as
' predicates for ListCollectionViews; their state comes from the constructor and from Daten.
' Parent supplies the area, the date, the new-booking flag and the booking's assignments, and the
' AktuellesMittel setter reads it.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.GrundDaten.KulturGruppen
Imports Datenmodel.Stammdaten

Public Class vmPSDetail
Inherits ViewModelMaster


Implements IDataErrorInfo
''' <summary>
''' Booking date from the constructor; read only by the "AktuellesMittel" validation, which skips
''' its deadline check while this is Nothing.
''' </summary>
Protected Friend Datum As Date?
''' <summary>
''' Used only by BestandErrechnen to get the stock value of each listed product.
''' </summary>
Dim PSMVW As New DatenVerwaltung.Betriebsmittel.PsmittelVW
    ''' <summary>
    ''' One warning row per booking assignment: Letztmalig is filled only when the interval is
    ''' violated, and the two counts only when the maximum number is exceeded, so unset fields stay
    ''' Nothing.
    ''' </summary>
    Public Class AbstandsInfo
        Public Property Zuordnung As Buchen.BuchungsZuordnung
        Public Property Letztmalig As Date?
        Public Property AktuelleAnzahl As Integer?
        Public Property MaxAnzahl As Integer?
    End Class
    ''' <summary>
    ''' Pairs a product with its stock value for BestandsListe.
    ''' </summary>
    Public Class MittelBestand
        Public Property Mittel As PsMittel
        Public Property Menge As Double
    End Class
    ''' <summary>
    ''' Predicate state for IndikationenView: KGruppen, UG and BabyLeaf come from the constructor,
    ''' RefIndikationen from the Daten setter.
    ''' </summary>
    Public Class IndikationenFilter
        Public Property KGruppen As List(Of KulturGruppe)
        Public UG As Boolean
        Public BuchungsDatum As Date
        Public BabyLeaf As Boolean = False
        Public RefIndikationen As New List(Of PsIndikation)
        ''' <summary>
        ''' Decides whether an indication row is shown; the culture match uses only the first
        ''' culture group's PsHierarchie and compares cultures by reference.
        ''' </summary>
        Public Function Filter(item As Object) As Boolean
            Dim OK As Boolean = False
            Dim vm As vmIndikation = TryCast(item, vmIndikation)
            Dim Ind As PsIndikation
            If vm Is Nothing Then Return False
            Ind = vm.Daten
            If Ind Is Nothing Then Return False
            ' Stored indications of the edited detail pass before the deleted and expired checks,
            ' so a saved booking still shows its chosen indications.
            If RefIndikationen.Contains(Ind) Then Return True
            If Ind.geloescht Then Return False
            If Ind.Beize Then Return False
            If Ind.IsBabyLeaf AndAlso BabyLeaf = False Then Return False
            If Ind.Abgelaufen Then Return False
            ' True when the indication's timing codes contain VL, BL or VS; this changes how the
            ' culture match is judged below.
            Dim Vorlauf = Ind.ZeitpunktCODEs.Contains("VL") OrElse Ind.ZeitpunktCODEs.Contains("BL") OrElse Ind.ZeitpunktCODEs.Contains("VS")
            ' Without culture groups only the reference indications can pass.
            If KGruppen Is Nothing Then Return False
            ' The glass flag must match exactly: an under-glass booking shows only under-glass
            ' indications, otherwise only the others.
            If UG Then
                If Ind.UnterGlas = False Then Return False
            Else
                If Ind.UnterGlas Then Return False
            End If

            Dim nnCount As Integer
            If Vorlauf Then nnCount = 0
            Dim hatNN As Boolean = False

            ' OK becomes true once any KulturListe entry is the same instance as a hierarchy
            ' culture and stays true across later passes. For Vorlauf indications, each pass
            ' clears OK again unless some entry seen so far has an Id starting with "NNN".
            For Each kul As Datenmodel.Stammdaten.PsKulturen.PsKultur In KGruppen(0).PsHierarchie.Values
                For Each KZ As KulturZuOrdnungen.KulturZuOrdnung In Ind.KulturListe
                    If Vorlauf AndAlso KZ.PsKultur.Id.StartsWith("NNN") Then hatNN = True
                    If KZ.PsKultur Is kul Then
                        OK = True
                    End If
                Next
                If Vorlauf Then
                    If OK AndAlso Not hatNN Then OK = False
                End If

            Next
            ' Exclusions win over a positive match: any AusschlussListe culture that is the same
            ' instance as a hierarchy culture rejects the indication.
            If OK AndAlso Ind.AusschlussListe IsNot Nothing Then
                For Each kul2 As Datenmodel.Stammdaten.PsKulturen.PsKultur In KGruppen(0).PsHierarchie.Values
                    For Each el As Datenmodel.Stammdaten.PsKulturen.PsKultur In Ind.AusschlussListe
                        If el Is kul2 Then OK = False
                    Next
                Next
            End If

            Return OK

        End Function
    End Class
    ''' <summary>
    ''' Backing list of indication rows, refilled on every product change; IndikationenView shows it
    ''' through IndiFilter.
    ''' </summary>
    Private IndikationsListe As New ObjectModel.ObservableCollection(Of vmIndikation)
    Public Property IndikationenView As New ListCollectionView(IndikationsListe)
    Public Property AktuelleKulturGruppe As KulturGruppe
    Public Property GruppenView As ListCollectionView
    ''' <summary>
    ''' Declared WithEvents so a MapObjectChanged event from the product list re-applies the product
    ''' filter.
    ''' </summary>
    Private WithEvents PSMliste As Pflanzenschutzmittel = DModell.Betriebsmittel.Pflanzenschutzmittel
    Private _Daten As Buchen.PsDetail
    ''' <summary>
    ''' The order in the setter matters. The stored indications (up to five slots) go into
    ''' RefIndikationen before AktuellesMittel is assigned, because that setter installs the filter.
    ''' They are marked chosen only afterwards, since the setter rebuilds the rows. RefPSM keeps the
    ''' stored product visible, and PSFiltern runs even when Daten.Mittel is Nothing.
    ''' </summary>
    Public Property Daten As Buchen.PsDetail
    Get
        Return Me._Daten
    End Get
    Set(ByVal value As Buchen.PsDetail)
        Me._Daten = value
            If Daten.Mittel IsNot Nothing Then
            If Daten.Ind1 IsNot Nothing Then IndiFilter.RefIndikationen.Add(Daten.Ind1)
            If Daten.Ind2 IsNot Nothing Then IndiFilter.RefIndikationen.Add(Daten.Ind2)
            If Daten.Ind3 IsNot Nothing Then IndiFilter.RefIndikationen.Add(Daten.Ind3)
            If Daten.Ind4 IsNot Nothing Then IndiFilter.RefIndikationen.Add(Daten.Ind4)
            If Daten.Ind5 IsNot Nothing Then IndiFilter.RefIndikationen.Add(Daten.Ind5)
            AktuellesMittel = Daten.Mittel
            If Daten.Ind1 IsNot Nothing Then IndiEintragen(Daten.Ind1)
            If Daten.Ind2 IsNot Nothing Then IndiEintragen(Daten.Ind2)
            If Daten.Ind3 IsNot Nothing Then IndiEintragen(Daten.Ind3)
            If Daten.Ind4 IsNot Nothing Then IndiEintragen(Daten.Ind4)
            If Daten.Ind5 IsNot Nothing Then IndiEintragen(Daten.Ind5)
            PSMFilter.RefPSM = Daten.Mittel
        End If
        PSFiltern()
    End Set
    End Property
    ''' <summary>
    ''' Matches by Id, not by reference, over every row in IndikationsListe including rows hidden by
    ''' the filter, and marks each matching row as chosen.
    ''' </summary>
    Private Sub IndiEintragen(Indikation As PsIndikation)
        For Each Ind As vmIndikation In IndikationsListe
            If Ind.Daten.Id = Indikation.Id Then Ind.Gewählt = True
        Next
    End Sub
    ''' <summary>
    ''' Cleared only in the AktuellesMittel setter; AuflagenErmittteln only adds to it, skipping
    ''' items already present.
    ''' </summary>
    Public Property AuflagenListe As New ObjectModel.ObservableCollection(Of Datenmodel.Stammdaten.PSAuflagen.PsAuflage)
    Public Property AuflagenView As New ListCollectionView(AuflagenListe)
    Public Property PSMittelView As ListCollectionView
    Public Property Parent As VMBuchen
    ''' <summary>
    ''' Number of chosen rows visible in IndikationenView, set by IndikationenZählen and checked by
    ''' the "IndiZahl" validation.
    ''' </summary>
    Public Property IndiZahl As Integer

    Public Property UG As Boolean

    ''' <summary>
    ''' The getter reads Daten.Mittel, so Daten must be set first; assigning Nothing clears the
    ''' conditions and leaves everything else unchanged.
    ''' </summary>
    Public Property AktuellesMittel As PsMittel
    Get
        Return Daten.Mittel
    End Get
    Set(ByVal value As PsMittel)
        AuflagenListe.Clear()
        If value Is Nothing Then Exit Property
            Daten.Mittel = value
            OnPropertyChanged("AktuellesMittel")
        IndikationsListe.Clear()
        If value IsNot Nothing Then
            Dim M2 As PsMittel
            ' Indications always come from the reference product. A product whose Id equals its
            ' ReferenzMittelId is its own reference; any other product shows the indications of
            ' its ReferenzMittel.
            If value.Id = value.ReferenzMittelId Then M2 = value Else M2 = value.ReferenzMittel
            For Each Ind As PsIndikation In M2.Indikationen
                IndikationsListe.Add(New vmIndikation(Me, Ind))
            Next
        End If

        ' The price is preset only for new bookings, as GrundPreis × PreisEH.Faktor (base price 12
        ' with factor 5 gives 60); without a base price it becomes Nothing. Existing bookings keep
        ' their stored price.
        If Parent.IstNeuBuchung Then
            If Daten.Mittel.GrundPreis.HasValue Then Daten.Preis = Daten.Mittel.GrundPreis * Daten.Mittel.PreisEH.Faktor Else Daten.Preis = Nothing
            OnPropertyChanged("Preis")
        End If
        ' Assigning the filter after the list is filled makes the view evaluate every new row.
        IndikationenView.Filter = AddressOf IndiFilter.Filter

            ' A single visible row that is selectable gets chosen automatically.
            If IndikationenView.Count = 1 AndAlso IndikationenView(0).Waehlbar Then IndikationenView(0).Gewählt = True
        ' ZeigeRegelmenge is true only when none of the insecticide, fungicide or herbicide bits
        ' is set; it also switches ZweckText between "Indikation" and "Zweck".
        If AktuellesMittel IsNot Nothing Then ZeigeRegelmenge = CBool((AktuellesMittel.WirkbereichsWert And PsMittel.Wirkbereichswerte.Insektizid) = 0 AndAlso
                                                                    (AktuellesMittel.WirkbereichsWert And PsMittel.Wirkbereichswerte.Fungizid) = 0 AndAlso
                                                                                                                (AktuellesMittel.WirkbereichsWert And PsMittel.Wirkbereichswerte.Herbizid) = 0)

        OnPropertyChanged("ZeigeRegelmenge")
        OnPropertyChanged("ZweckText")
        ' Counting indications also sets AktuelleIndikation, which runs the interval check, and
        ' then collects conditions and checks the dose; stock and product conditions follow.
        IndikationenZählen()
        BestandErrechnen()
        AuflagenErmittteln()
    End Set
    End Property
    ''' <summary>
    ''' Keeps conditions whose StartKey is NG or NZ, the one with ID NN410, and NB conditions whose
    ''' name lacks "B4". They are collected from the product and from every chosen row visible in
    ''' IndikationenView.
    ''' </summary>
    Private Sub AuflagenErmittteln()
        If AktuellesMittel IsNot Nothing Then
            For Each PSM As Datenmodel.Betriebsmittel.PSAuflagenZuordnungen.PsAuflagenZuordnung In AktuellesMittel.Auflagen
                If PSM.PsAuflage.StartKey = "NG" OrElse PSM.PsAuflage.StartKey = "NZ" OrElse PSM.PsAuflage.ID = "NN410" OrElse
                    (PSM.PsAuflage.StartKey = "NB" AndAlso PSM.PsAuflage.Name.Contains("B4") = False) Then
                    If AuflagenListe.Contains(PSM.PsAuflage) = False Then AuflagenListe.Add(PSM.PsAuflage)
                End If
            Next
            For Each ind As vmIndikation In IndikationenView
                If ind.Gewählt Then
                    For Each AL As Datenmodel.Betriebsmittel.PSAuflagenZuordnungen.PsAuflagenZuordnung In ind.Daten.Auflagen
                        If AL.PsAuflage.StartKey = "NG" OrElse AL.PsAuflage.StartKey = "NZ" OrElse AL.PsAuflage.ID = "NN410" OrElse
                            (AL.PsAuflage.StartKey = "NB" AndAlso AL.PsAuflage.Name.Contains("B4") = False) Then
                            If AuflagenListe.Contains(AL.PsAuflage) = False Then AuflagenListe.Add(AL.PsAuflage)
                        End If
                    Next
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Called only after a non-Nothing product is set. Products with no PsNummer, or one shorter
    ''' than six characters, are listed alone. Otherwise the first six characters form a prefix. If
    ''' the prefix starts with the BetriebsId text, the product is again listed alone. If not, every
    ''' displayed product whose number starts with the prefix is listed, so a number "123456-01"
    ''' lists all displayed "123456…" products.
    ''' </summary>
    Private Sub BestandErrechnen()
        BestandsListe.Clear()
        Dim Liste As List(Of PsMittel)
        If AktuellesMittel.PsNummer Is Nothing OrElse AktuellesMittel.PsNummer.Length < 6 Then
            Liste = New List(Of PsMittel) From {AktuellesMittel}
        Else
            Dim NR As String = AktuellesMittel.PsNummer.Substring(0, 6)
            If NR.StartsWith(DModell.BetriebsId.ToString) Then
                Liste = New List(Of PsMittel) From {AktuellesMittel}
            Else
                Liste = DModell.Betriebsmittel.Pflanzenschutzmittel.PSListe.Values.Where(Function(P) P.Anzeigen _
                        AndAlso P.PsNummer IsNot Nothing AndAlso P.PsNummer.StartsWith(NR)).ToList
            End If
        End If
        For Each M As PsMittel In Liste
            Dim Bestand As Double = PSMVW.BestandsWert(M, False)
            BestandsListe.Add(New MittelBestand With {.Mittel = M, .Menge = Bestand})
        Next
    End Sub
    ''' <summary>
    ''' Bound list of products and their stock values, rebuilt by each BestandErrechnen call.
    ''' </summary>
    Public Property BestandsListe As New ObjectModel.ObservableCollection(Of MittelBestand)


    ''' <summary>
    ''' Passes straight through to Daten.Preis; the change notification lets the "Preis" validation
    ''' run again.
    ''' </summary>
    Public Property Preis As Double?
        Get
            Return Daten.Preis
        End Get
        Set(ByVal value As Double?)
            Daten.Preis = value
            OnPropertyChanged("Preis")
        End Set
    End Property
    ''' <summary>
    ''' Validation flags set by the indexer, one per checked column; they start False, so DatenOK
    ''' stays False until each of the four columns has been validated.
    ''' </summary>
    Private bMenge, bPreis, bIndi, bMittel As Boolean
    ''' <summary>
    ''' Counts only chosen rows that pass the filter and makes the first one AktuelleIndikation;
    ''' then refreshes the conditions and the dose hint.
    ''' </summary>
    Public Sub IndikationenZählen()
        IndiZahl = 0
        AktuelleIndikation = Nothing
        For Each Indi As vmIndikation In IndikationenView
            If Indi.Gewählt Then
                IndiZahl += 1
                If IndiZahl = 1 Then AktuelleIndikation = Indi
            End If
        Next
        OnPropertyChanged("IndiZahl")
        AuflagenErmittteln()
        AufwandPrüfen()
    End Sub
    Public ReadOnly Property ZweckText As String
    Get
        If ZeigeRegelmenge Then
            Return "Indikation"
        Else
            Return "Zweck"
        End If
    End Get
    End Property
    ''' <summary>
    ''' Each assignment, including Nothing, reruns the interval check; Nothing leaves the warning
    ''' list empty.
    ''' </summary>
    Public Property AktuelleIndikation As vmIndikation
    Get
        Return _AktuelleIndi
    End Get
    Set(ByVal value As vmIndikation)
        _AktuelleIndi = value
        OnPropertyChanged("AktuelleIndikation")
            BehandlungsabstandPruefen()
    End Set
    End Property
    Private _AktuelleIndi As vmIndikation

    Public Property Abstandswarnungen As New ObjectModel.ObservableCollection(Of AbstandsInfo)
    ''' <summary>
    ''' Runs for each assignment Bz of the parent booking. It scans the field's non-deleted
    ''' assignments that share Bz's Satz, or where either side has none. Matching details are
    ''' non-deleted items whose reference product is the current one's reference product; they raise
    ''' BuchungsMenge, which starts at 1 for this booking, when they belong to another
    ''' Sammelbuchung. Letztmalig keeps the latest date before Parent.Datum.
    ''' </summary>
    Private Sub BehandlungsabstandPruefen()
        Abstandswarnungen.Clear()
        Dim Kol As New Dictionary(Of Buchen.BuchungsZuordnung, AbstandsInfo)
        If _AktuelleIndi Is Nothing Then Exit Sub
        ' The check runs only when the indication has a positive minimum interval and a non-blank
        ' unit.
        If _AktuelleIndi.Daten.AbstandVON > 0 AndAlso String.IsNullOrWhiteSpace(_AktuelleIndi.Daten.AbstandEH) = False Then
            For Each Bz As Buchen.BuchungsZuordnung In Parent.Daten.Zuordnungen
                Dim BuchungsMenge As Integer = 1
                For Each vz As KeyValuePair(Of Guid, Buchen.BuchungsZuordnung) In Bz.Schlag.BuchungsZuordnungen
                    If Not vz.Value.geloescht Then
                        If (Bz.Satz Is Nothing) OrElse (vz.Value.Satz Is Nothing) OrElse (vz.Value.Satz Is Bz.Satz) Then
                            ' Date Nothing is Date.MinValue; without a matching earlier use,
                            ' MinValue plus the interval stays before the booking date, so no
                            ' interval warning arises.
                            Dim Letztmalig As Date = Nothing
                            Dim Sammel As Buchen.Sammelbuchung = Nothing
                            For Each det As Buchen.BuchungsDetailElementMaster In vz.Value.Sammelbuchung.Details
                                If det.geloescht = False AndAlso TypeOf det.Mittel Is PsMittel Then
                                    Dim dmittel As PsMittel = TryCast(det.Mittel, PsMittel).ReferenzMittel
                                    If dmittel Is AktuellesMittel.ReferenzMittel Then
                                        If Not Bz.Sammelbuchung Is det.Sammelbuchung Then BuchungsMenge += 1
                                        Sammel = det.Sammelbuchung
                                        If vz.Value.Datum > Letztmalig AndAlso vz.Value.Datum < Parent.Datum Then Letztmalig = vz.Value.Datum
                                    End If
                                End If

                            Next

                            ' The interval is turned into hours: D × 24, W × 168, O × 720 (30
                            ' days); any other unit code is taken as hours. For example, 7 with
                            ' "D" is 168 hours, so a use 3 days before the booking date triggers a
                            ' warning.
                            Dim Intervall As DateInterval = DateInterval.Hour
                            ' max is the larger of MaxKultur and MaxAnwendung, or 0 when neither
                            ' is positive, which disables the count check. With max 2 and
                            ' BuchungsMenge 3 the row shows 3 of 2.
                            Dim max As Integer
                            If _AktuelleIndi.Daten.MaxKultur > max Then max = _AktuelleIndi.Daten.MaxKultur
                            If _AktuelleIndi.Daten.MaxAnwendung > max Then max = _AktuelleIndi.Daten.MaxAnwendung
                            Dim Intval As Integer = _AktuelleIndi.Daten.AbstandVON
                            If _AktuelleIndi.Daten.AbstandEH = "D" OrElse String.IsNullOrWhiteSpace(_AktuelleIndi.Daten.AbstandEH) = True Then
                                Intval = Intval * 24
                            ElseIf _AktuelleIndi.Daten.AbstandEH = "W" Then
                                Intval = Intval * 24 * 7
                            ElseIf _AktuelleIndi.Daten.AbstandEH = "O" Then
                                Intval = Intval * 24 * 30
                            End If
                            If DateAdd(Intervall, Intval, Letztmalig) > Parent.Datum OrElse (max > 0 AndAlso max < BuchungsMenge) Then
                                    Dim Zw As New AbstandsInfo With {.Zuordnung = Bz}
                                    If DateAdd(Intervall, Intval, Letztmalig) > Parent.Datum Then
                                        Zw.Letztmalig = Letztmalig
                                    End If
                                    If max > 0 AndAlso max < BuchungsMenge Then
                                        Zw.MaxAnzahl = max
                                        Zw.AktuelleAnzahl = BuchungsMenge
                                    End If
                                    ' Each later offending assignment overwrites the entry for Bz,
                                    ' so the stored row carries the last one found and the count
                                    ' reached by then.
                                    Kol(Bz) = Zw
                                End If
                        End If
                    End If

                Next

            Next
        End If
        ' The dictionary keyed by assignment yields at most one warning row per assignment of the
        ' booking.
        For Each el As AbstandsInfo In Kol.Values
            Abstandswarnungen.Add(el)

        Next
        ' Both widths depend on the warning count, so they are raised after every check.
        OnPropertyChanged("FensterWidth")
        OnPropertyChanged("WarnspalteWidth")
    End Sub
    ''' <summary>
    ''' The window is 1050 wide when there are warnings, else 700; assigned values are ignored.
    ''' </summary>
    Public Property FensterWidth As Double
    Get
        Return If(Abstandswarnungen.Count > 0, 1050, 700)
    End Get
    Set(value As Double)

    End Set
    End Property
    ''' <summary>
    ''' The warning column gets a 5* share only when warnings exist and is zero pixels otherwise.
    ''' </summary>
    Public ReadOnly Property WarnspalteWidth As GridLength
    Get
        Return If(Abstandswarnungen.Count = 0, New GridLength(0, GridUnitType.Pixel), New GridLength(5, GridUnitType.Star))
    End Get
    End Property

    Private MaxMenge As Double?
    Public Property ZeigeRegelmenge As Boolean
    Private _haBezug As Boolean = True
    ''' <summary>
    ''' True means Aufwand is per hectare, False means a total for the area; both cases recompute
    ''' the amounts and the dose hint.
    ''' </summary>
    Public Property HaBezug As Boolean
    Get
        Return _haBezug
    End Get
    Set(ByVal value As Boolean)
        _haBezug = value
        Mengerechnen()
        AufwandPrüfen()
    End Set
    End Property
    Public Property GesamtBezug As Boolean

    Public Property _Aufwand As Double
    ''' <summary>
    ''' Changing the dose only recomputes amounts; the dose hint is refreshed by the "Aufwand"
    ''' validation and by IndikationenZählen.
    ''' </summary>
    Public Property Aufwand As Double
    Get
        Return _Aufwand
    End Get
    Set(ByVal value As Double)
        _Aufwand = value
        Mengerechnen()
    End Set
    End Property

    Public ReadOnly Property Fläche As Double
    Get
        Return Parent.EinsatzFläche
    End Get
    End Property
    Public Property AusbringMenge As String
    Public Property WirkBereich As Datenmodel.Stammdaten.PSWirkbereiche.PSwirkbereich
    Get
        Return _WirkBereich
    End Get
    Set(ByVal value As Datenmodel.Stammdaten.PSWirkbereiche.PSwirkbereich)
        _WirkBereich = value
        PSMFilter.Wirkbereich = value
        PSFiltern()
    End Set
    End Property

    ''' <summary>
    ''' Element -1 is the default; the product filter treats Id -1 as no restriction on
    ''' Wirkbereiche.
    ''' </summary>
    Private _WirkBereich As Datenmodel.Stammdaten.PSWirkbereiche.PSwirkbereich = DModell.Stammdaten.PsWirkbereiche.GetElement(-1)

    ''' <summary>
    ''' True only while the parent reports a positive area.
    ''' </summary>
    Public ReadOnly Property ZeigeGesammt As Boolean
    Get
        Return Fläche > 0
    End Get
    End Property
    Friend IstStreifenSpritzung As Boolean
    ''' <summary>
    ''' Weighted area from the parent for plain or strip spraying; 0 is replaced by 1, so the
    ''' amounts stay defined and a total then equals the per-hectare amount.
    ''' </summary>
    Private Function RFläche() As Double
        Dim Gewichtet As Double = Parent.GewichteteFläche(IstStreifenSpritzung)
        If Gewichtet = 0 Then Gewichtet = 1
        Return Gewichtet
    End Function
    ''' <summary>
    ''' Per hectare: Menge = Aufwand, and the text shows Aufwand × area, rounded to whole units when
    ''' DosierEH.Faktor &lt; 0.1 and to 3 decimals otherwise. Total: Menge = Aufwand / area rounded
    ''' to 3 decimals, and GesamtMenge keeps the total. Aufwand 3 on 2.5 ha gives "7.5 … gesamt" or
    ''' "1.2 …/ha".
    ''' </summary>
    Private Sub Mengerechnen()
        If AktuellesMittel IsNot Nothing Then
            If HaBezug Then
                Daten.Menge = _Aufwand
                AusbringMenge = Math.Round(_Aufwand * RFläche(), If(AktuellesMittel.DosierEH.Faktor < 0.1, 0, 3)) & " " & AktuellesMittel.DosierEH.Name & " gesamt"
                Daten.GesamtMenge = Nothing
            Else
                Daten.Menge = Math.Round(_Aufwand / RFläche(), 3)
                AusbringMenge = Daten.Menge & " " & AktuellesMittel.DosierEH.Name & "/ha"
                Daten.GesamtMenge = _Aufwand
            End If
            OnPropertyChanged("AusbringMenge")
        End If
    End Sub

    ''' <summary>
    ''' Runs the same validation as the default indexer for a named column.
    ''' </summary>
    Public Function ItemCheck(columnName As String) As String
        Return Item(columnName)
    End Function

    Public Property AufwandHinweis As String
    Public Property AufwandMitHoehenbezug As String
    ''' <summary>
    ''' Runs only when the current indication has AufWandsInfo and Aufwand &gt; 0; otherwise both
    ''' texts end empty.
    ''' </summary>
    Private Sub AufwandPrüfen()
        AufwandHinweis = ""
        AufwandMitHoehenbezug = ""
        If _AktuelleIndi?.Daten?.AufWandsInfo IsNot Nothing AndAlso Aufwand > 0 Then
            Dim Max As Datenmodel.Betriebsmittel.PsIndikation.AufwandsMenge = Nothing
            ' The loop leaves Max at the last entry of AufwandsMengen, which is the entry used for
            ' comparison.
            For Each menge In _AktuelleIndi.Daten.AufWandsInfo.AufwandsMengen
                Max = menge
            Next

            If Max IsNot Nothing Then
                If Max.HatHöhenbezug Then
                    AufwandMitHoehenbezug = "Aufwandsmenge mit Höhenbezug: Keine Mengenbewertung"
                Else
                    ' The dose becomes a per-hectare value divided by DosierEH.Faktor, and the
                    ' limit is divided by 1000 for units GH and CH. A dose of 1.5 with factor 1
                    ' against a limit of 1.0 gives a hint.
                    Dim MengeJeHa As Double = Aufwand / AktuellesMittel.DosierEH.Faktor / If(HaBezug, 1, RFläche)
                    Dim Grenze As Double = Max.MittelMenge
                    Dim kilo As Boolean = Max.MittelEinheit = "GH" OrElse Max.MittelEinheit = "CH"
                    If kilo Then Grenze /= 1000
                    If MengeJeHa > Grenze Then
                        AufwandHinweis = String.Format("Aufwandsmenge von {0} {1}/ha überschreitet die Maximalmenge {2} {3}", Math.Round(Aufwand / If(HaBezug, 1, RFläche), 3), AktuellesMittel.DosierEH.Name, Max.MittelMenge, Max.MittelEinheit)
                    End If
                End If


            End If
        End If
        OnPropertyChanged("AufwandHinweis")
        OnPropertyChanged("AufwandMitHoehenbezug")
    End Sub
    ''' <summary>
    ''' Called by WPF binding validation with a property name. It updates the matching flag, returns
    ''' the reason text, and always raises DatenOK so the combined state refreshes; unknown names
    ''' return "".
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal columnName As String) As String Implements IDataErrorInfo.Item
    Get
        Dim Grund As String = ""
        Select Case columnName
                Case "Aufwand"
                    ' Validates Daten.Menge, which Mengerechnen derives from Aufwand, and also
                    ' refreshes the dose hint.
                    bMenge = Prüfen.WertCheck(Daten.Menge, Grund, 0, True, False, Nothing, Nothing)
                    AufwandPrüfen()

                Case "AktuellesMittel"
                    bMittel = Prüfen.ObjektCheck(AktuellesMittel, Grund)
                    ' A product whose Aufbrauchfrist lies before the booking date is rejected with
                    ' a message; there is no check without a booking date or deadline.
                    If bMittel AndAlso Datum IsNot Nothing Then
                        If AktuellesMittel.Aufbrauchfrist.HasValue AndAlso AktuellesMittel.Aufbrauchfrist.Value < Datum.Value Then
                            bMittel = False
                            Grund = "Aufbrauchfrist überschritten, Mittel kann zum gewählten Datum nicht eingesetzt werden."
                        End If
                    End If
                ' Products without insecticide, fungicide or herbicide bits pass regardless of the
                ' count; the others need the count check; no product fails.
                Case "IndiZahl"
                    If AktuellesMittel IsNot Nothing Then
                        bIndi = CBool((AktuellesMittel.WirkbereichsWert And PsMittel.Wirkbereichswerte.Insektizid) = 0 AndAlso
                                                                    (AktuellesMittel.WirkbereichsWert And PsMittel.Wirkbereichswerte.Fungizid) = 0 AndAlso
                                                                                                                (AktuellesMittel.WirkbereichsWert And PsMittel.Wirkbereichswerte.Herbizid) = 0) OrElse Prüfen.WertCheck(IndiZahl, Grund, 0, True, False, Nothing, Nothing)
                    Else : bIndi = False
                    End If
                ' A price is required only when the settings enable cost capture; otherwise the
                ' flag is simply set.
                Case "Preis"
                    If DModell.AktuelleSettings.KostenErfassen Then
                        bPreis = Prüfen.WertCheck(Daten.Preis, Grund, 0, True, False, Nothing, Nothing)
                    Else
                        bPreis = True
                    End If

            End Select
        OnPropertyChanged("DatenOK")
        Return Grund
    End Get
    End Property
    Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
    Get
        Throw New NotImplementedException
    End Get
    End Property

    ''' <summary>
    ''' PSMFilter drives PSMittelView and IndiFilter drives IndikationenView; both are filled by the
    ''' constructor and by the Daten setter.
    ''' </summary>
    Private PSMFilter As New PSMittelFilter
    Private IndiFilter As New IndikationenFilter
    ''' <summary>
    ''' Predicate for the product list; it reads its settings and work areas through its own
    ''' Datenmodel.Daten.Instance reference.
    ''' </summary>
    Public Class PSMittelFilter
        Dim DModell As Datenmodel.Daten = Datenmodel.Daten.Instance()
        Public Property KGruppen As List(Of KulturGruppe)
        Public Property Wirkbereich As Datenmodel.Stammdaten.PSWirkbereiche.PSwirkbereich = DModell.Stammdaten.PsWirkbereiche.GetElement(-1)
        Public Property RefPSM As Datenmodel.Betriebsmittel.PsMittel
        Public Property NurGranulate As Boolean
        ''' <summary>
        ''' The stored product always passes. Deleted products, non-granulates when NurGranulate is
        ''' set, and stored-goods products fail. A product whose bit matches a chosen herbicide,
        ''' fungicide or insecticide group passes without any culture check.
        ''' </summary>
        Public Function Filter(item As Object) As Boolean
            Dim PSM As PsMittel = TryCast(item, PsMittel)

            Dim OK As Boolean = False
            If PSM Is Nothing Then Return False
            If Object.ReferenceEquals(RefPSM, PSM) Then Return True
            If PSM.geloescht Then Return False
            If NurGranulate = True AndAlso PSM.Granulat = False Then Return False
            If PSM.Vorratsschutz Then Return False
            ' The bit test gives an Integer that VB treats as True when nonzero.
            If (PSM.WirkbereichsWert And PsMittel.Wirkbereichswerte.Herbizid) AndAlso Wirkbereich.Id = PsMittel.Wirkbereichswerte.Herbizid Then Return True
            If (PSM.WirkbereichsWert And PsMittel.Wirkbereichswerte.Fungizid) AndAlso Wirkbereich.Id = PsMittel.Wirkbereichswerte.Fungizid Then Return True
            If (PSM.WirkbereichsWert And PsMittel.Wirkbereichswerte.Insektizid) AndAlso Wirkbereich.Id = PsMittel.Wirkbereichswerte.Insektizid Then Return True
            ' For other groups, or for -1 meaning all, the product needs at least one usable
            ' indication of its reference product for the first culture group.
            If PSM.Wirkbereiche.Contains(Wirkbereich) Or Wirkbereich.Id = -1 Then
                If KGruppen Is Nothing OrElse KGruppen(0).PsHierarchie Is Nothing Then Return False
                Dim liste1 As New List(Of PsIndikation)
                If PSM.ReferenzMittel IsNot Nothing Then

                    For Each Ind As PsIndikation In PSM.ReferenzMittel.Indikationen
                        If Ind.IsBabyLeaf AndAlso DModell.AktuelleSettings.BabyLeaf = False Then Continue For
                            If Ind.Abgelaufen Then Continue For
                        Dim Vorlauf As Boolean = False
                        If OK Then Debug.WriteLine($"{PSM.Name}: {Ind.Name} - {Ind.ZulassungNr} Kulturen: {Ind.KulturListe.Count}  DbId {Ind.Id}")
                            If Ind.ZeitpunktCODEs.Contains("VL") OrElse Ind.ZeitpunktCODEs.Contains("BL") OrElse Ind.ZeitpunktCODEs.Contains("VS") Then Vorlauf = True
                        For Each kul As Datenmodel.Stammdaten.PsKulturen.PsKultur In KGruppen(0).PsHierarchie.Values
                            For Each KZ As KulturZuOrdnungen.KulturZuOrdnung In Ind.KulturListe
                                ' Vorlauf indications count only culture entries whose Id starts
                                ' with "NNN".
                                If Vorlauf AndAlso Not KZ.PsKultur.Id.StartsWith("NNN") Then Continue For
                                If KZ.PsKultur Is kul AndAlso KZ.Ausschluss = False AndAlso Not liste1.Contains(Ind) Then
                                    liste1.Add(Ind)
                                End If
                            Next
                        Next
                        ' A second pass drops the indication again if any matching entry is
                        ' flagged Ausschluss, even when another entry matched.
                        For Each kul As Datenmodel.Stammdaten.PsKulturen.PsKultur In KGruppen(0).PsHierarchie.Values
                            For Each KZ As KulturZuOrdnungen.KulturZuOrdnung In Ind.KulturListe
                                If KZ.PsKultur Is kul AndAlso KZ.Ausschluss Then liste1.Remove(Ind)
                            Next
                        Next

                    Next
                End If


                ' Products without a ReferenzMittel end with an empty list and are hidden.
                Return liste1.Count > 0
            Else
                Return False
            End If

        End Function
    End Class
    ''' <summary>
    ''' Reassigning Filter makes the view re-evaluate every product; called from Daten, WirkBereich
    ''' and the list-change handler.
    ''' </summary>
    Private Sub PSFiltern()
            PSMittelView.Filter = AddressOf PSMFilter.Filter
    End Sub

    Private Sub PSMliste_MapObjectChanged(ID As Guid) Handles PSMliste.MapObjectChanged
        PSFiltern()
    End Sub

    ''' <summary>
    ''' True only when dose, product, price and indication-count validations all passed.
    ''' </summary>
    Public ReadOnly Property DatenOK As Boolean
    Get
        Return bMenge And bMittel And bPreis And bIndi
    End Get
    End Property

    ''' <summary>
    ''' Parent is assigned first because later setters read it. PSMittelView gets its filter only
    ''' when Daten or WirkBereich is set or the product list changes.
    ''' </summary>
    Public Sub New(KGruppen As List(Of KulturGruppe), parent As VMBuchen, NurGranulate As Boolean, Unterglas As Boolean, BuchungsDatum As Date?)
            MyBase.New()
            Me.Parent = parent
        PSMittelView = New ListCollectionView(DModell.Betriebsmittel.Pflanzenschutzmittel.PSListe.DataCollection)
        PSMittelView.SortDescriptions.Add(New SortDescription("Name", ComponentModel.ListSortDirection.Ascending))
        If KGruppen IsNot Nothing Then AktuelleKulturGruppe = KGruppen(0)
        Dim Li As New List(Of Datenmodel.Stammdaten.StammdatenMaster.StammdatenElement)
        Li.Add(DModell.Stammdaten.PsWirkbereiche.GetElement(-1))
        ' The group list holds element -1 followed by the elements with Ids 1, 2, 4 … 16384, one
        ' per bit.
        For i = 0 To 14
            Li.Add(DModell.Stammdaten.PsWirkbereiche.GetElement(2 ^ i))
        Next
            Datum = BuchungsDatum
        GruppenView = New ListCollectionView(Li)
        PSMFilter.KGruppen = KGruppen
            PSMFilter.NurGranulate = NurGranulate
            IndiFilter.KGruppen = KGruppen
            IndiFilter.UG = Unterglas
            IndiFilter.BabyLeaf = DModell.AktuelleSettings.BabyLeaf
        ' A missing booking date becomes the default Date here, while the Datum field keeps
        ' Nothing.
        IndiFilter.BuchungsDatum = BuchungsDatum.GetValueOrDefault()
        UG = Unterglas
        AuflagenView.SortDescriptions.Add(New ComponentModel.SortDescription("Id", ComponentModel.ListSortDirection.Ascending))

    End Sub
End Class
