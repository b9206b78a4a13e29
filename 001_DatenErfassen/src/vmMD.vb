' Backs the mineral-fertiliser part of a booking. It finds or creates the MdDetail among the
' parent booking's details and turns the entered amount into a per-hectare value and a total,
' using the parent's area. It also derives nutrient totals for display. The entered figure is kept
' in _Aufwand and read according to HaBezug; MengeRechnen writes Menge and GesamtMenge back to the
' detail and raises all change notifications. Fertilisers are offered through a sorted, filtered
' view, and IDataErrorInfo checks set flags that DatenOK combines.
Imports System.Windows
Imports System.Windows.Data
Imports DatenErfassen.DModell
Imports System.ComponentModel
Imports Datenmodel
Imports DatenErfassen.Prüfen
Imports Datenmodel.Stuff
Imports Datenmodel.Buchen
Imports DatenErfassen.VM_Behandlung
Imports DatenErfassen.Calculator


Public Class vmMD
    Inherits DetailMaster
    Implements IDataErrorInfo, IDungInhalt
    ''' <summary>
    ''' Accepts only MineralDuenger items that have a dosage unit. Hidden items (Anzeigen False)
    ''' pass only when their Id equals RefMD, so the fertiliser already booked stays selectable.
    ''' </summary>
    Private Class MineraldüngerFilter
        Public RefMD As Datenmodel.Betriebsmittel.MineralDuenger
        Function Filter(ByVal item As Object) As Boolean
            Dim d As Datenmodel.Betriebsmittel.MineralDuenger
            d = TryCast(item, Datenmodel.Betriebsmittel.MineralDuenger)
            If d Is Nothing OrElse d.DosierEH Is Nothing Then
                Return False
            End If

            If d.Anzeigen = False Then
                If RefMD Is Nothing Then
                    Return False
                Else
                    Return d.Id = RefMD.Id

                End If
            Else
                Return True
            End If
        End Function
    End Class
    ''' <summary>
    ''' One filter instance serves the view; its RefMD is set when an existing MdDetail is loaded.
    ''' </summary>
    Dim MDFilter As New MineraldüngerFilter
    Public Sub New(p As VMBuchen)
        Me.Parent = p
        ' The view wraps the shared fertiliser collection and sorts it by Name ascending.
        Me.MDüngerView = New ListCollectionView(DModell.Betriebsmittel.Mineralduenger.MDListe.DataCollection)
        Me.MDüngerView.SortDescriptions.Add(New SortDescription("Name", System.ComponentModel.ListSortDirection.Ascending))
    End Sub
    Public Overrides Sub OnMittelFilterRefresh()
        FilterMD()
    End Sub
    Private Sub FilterMD()
        ' Assigning the Filter delegate makes the view re-evaluate every item, so a changed RefMD
        ' or Anzeigen takes effect.
        MDüngerView.Filter = AddressOf MDFilter.Filter
    End Sub
    Public Property MDüngerView As ListCollectionView

    Public Overrides Sub MaschinenKombi(Kombi As Datenmodel.GrundDaten.MaschinenKombinationen.MaschinenKombi)
        If Kombi Is Nothing Then Exit Sub
        ' Only on a new booking, the combination's standard activity replaces the parent's
        ' activity, unless its Id equals PS_Sonstige_ID.
        If Parent.IstNeuBuchung AndAlso Kombi.Standardtaetigkeit IsNot Nothing AndAlso (Kombi.Standardtaetigkeit.Id <> Guid.Parse(KeyFunktionen.PS_Sonstige_ID)) Then
            Parent.Taetigkeit = Kombi.Standardtaetigkeit
        End If
    End Sub

    Public Overrides Sub GewählteKulturGruppen(KGruppen As List(Of Datenmodel.GrundDaten.KulturGruppen.KulturGruppe), Optional Kultur As Datenmodel.GrundDaten.Kulturen.Kultur = Nothing)
    End Sub

    ''' <summary>
    ''' The per-hectare and total conversion depends on Fläche, so an area change recalculates both.
    ''' </summary>
    Public Overrides Sub OnFlaechenänderung()
        MengeRechnen()
    End Sub
    Public Overrides ReadOnly Property Detail As BuchungsDetailElementMaster
        Get
            Return _AktBuchung
        End Get
    End Property


    Private _AktBuchung As MdDetail
    ''' <summary>
    ''' On first read, the getter scans the parent's details for an MdDetail; if several exist, the
    ''' last one wins because the loop does not stop. A stored GesamtMenge means the amount was
    ''' entered as a total, so HaBezug becomes False; otherwise Menge is taken as per hectare.
    ''' </summary>
    Public Property AktuelleBuchung As MdDetail
        Get
            If _AktBuchung Is Nothing Then
                Dim b As BuchungsDetailElementMaster
                For Each b In Parent.Daten.Details
                    If TypeOf b Is MdDetail Then
                        _AktBuchung = CType(b, MdDetail)
                        If b.GesamtMenge.HasValue Then
                            _Aufwand = _AktBuchung.GesamtMenge
                            ' _HaBezug is the _haBezug field, since VB names ignore case. Writing
                            ' the field skips the setter's recalculation.
                            _HaBezug = False
                        Else
                            _Aufwand = _AktBuchung.Menge
                            _HaBezug = True
                        End If
                        MDFilter.RefMD = _AktBuchung.Mittel
                        ' _AktBuchung is already set, so MengeRechnen's reads of AktuelleBuchung
                        ' do not re-enter this lookup.
                        MengeRechnen()
                    End If
                Next
                ' With no MdDetail present, a new one is added, the booking area becomes
                ' Mineraldüngung, and the activity is set to the DüngerStreuen work step.
                If _AktBuchung Is Nothing Then
                    _AktBuchung = New MdDetail(MDDetails.Instance(Nothing))
                    Parent.Daten.Details.Add(_AktBuchung)
                    Parent.Daten.Bereich = BuchungsBereich.Mineraldüngung
                    Parent.Taetigkeit = DModell.Grunddaten.Arbeitsgaenge.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Arbeitsgang, Arbeitstaetigkeit.DüngerStreuen, Nothing))
                End If
                FilterMD()
            End If
            Return _AktBuchung
        End Get
        Set(value As MdDetail)
            _AktBuchung = value
        End Set
    End Property
    Private _Aufwand As Double
    ''' <summary>
    ''' The getter returns the detail's stored Menge or GesamtMenge, depending on the mode. The
    ''' setter keeps the raw input, with Nothing becoming 0, and lets MengeRechnen write the detail.
    ''' </summary>
    Public Property Menge As Double?
        Get
            If HaBezug Then
                Return CType(AktuelleBuchung, BuchungsDetailElementMaster).Menge
            Else
                Return CType(AktuelleBuchung, BuchungsDetailElementMaster).GesamtMenge
            End If
        End Get
        Set(value As Double?)
            _Aufwand = If(value, 0)
            MengeRechnen()
        End Set
    End Property
    Public Property Preis As Double?
        Get
            Return CType(AktuelleBuchung, BuchungsDetailElementMaster).Preis
        End Get
        Set(value As Double?)
            CType(AktuelleBuchung, BuchungsDetailElementMaster).Preis = value
            OnPropertyChanged("Preis")
        End Set
    End Property

    ''' <summary>
    ''' For a new booking, the price defaults to GrundPreis times PreisEH.Faktor, for example 0.5 ×
    ''' 100 = 50. The Preis setter raises its own notification.
    ''' </summary>
    Public Property AktuellerDünger As Datenmodel.Betriebsmittel.MineralDuenger
        Get
            Return AktuelleBuchung.Mittel
        End Get
        Set(value As Datenmodel.Betriebsmittel.MineralDuenger)
            AktuelleBuchung.Mittel = value
            If Parent.IstNeuBuchung AndAlso AktuelleBuchung IsNot Nothing AndAlso AktuelleBuchung.Mittel?.GrundPreis IsNot Nothing Then
                Preis = AktuelleBuchung.Mittel.GrundPreis * AktuelleBuchung.Mittel.PreisEH.Faktor
            End If

            OnPropertyChanged("AktuellerDünger")
            MengeRechnen()
        End Set
    End Property
    Public Property AusbringMenge As String

    Private Sub MengeRechnen()
        Dim a As Double
        ' A zero area counts as 1 hectare, so the division below cannot be by zero.
        a = If(Fläche = 0, 1, Fläche)
        ' Per-hectare mode: 200 on 2.5 ha stores Menge 200, clears GesamtMenge and shows " 500.0
        ' <unit> gesamt". Total mode: 500 on 2.5 ha stores GesamtMenge 500 and Menge Round(500 /
        ' 2.5, 3) = 200.
        If HaBezug Then
            AktuelleBuchung.Menge = _Aufwand
            If AktuellerDünger IsNot Nothing Then
                ' AusbringMenge keeps its old text while no fertiliser is chosen.
                AusbringMenge = String.Format(" {0:F1} {1} gesamt", _Aufwand * a, AktuellerDünger.DosierEH.Name)
            End If
            AktuelleBuchung.GesamtMenge = Nothing
        Else
            AktuelleBuchung.Menge = System.Math.Round(_Aufwand / a, 3)
            If AktuellerDünger IsNot Nothing Then
                AusbringMenge = String.Format(" {0:F1} {1}/ha", AktuelleBuchung.Menge, AktuellerDünger.DosierEH.Name)
            End If

            AktuelleBuchung.GesamtMenge = _Aufwand
        End If
        OnPropertyChanged("AusbringMenge")

        If AktuellerDünger IsNot Nothing Then

            ' A star width shows the organic column and zero width hides it.
            ShowOrganisch = If(AktuellerDünger.Organisch, New GridLength(1, GridUnitType.Star), New GridLength(0))
            Dim d As Double
            ' Liquids with a numeric Dichte scale by density; all others use 1. The Gehalt values
            ' are percentages of GrundMenge. For example, NGehalt 27 on GrundMenge 200 of a solid
            ' gives Ngesamt 54. Nwirksam applies the NWirksamkeit factor to that total.
            d = If(AktuellerDünger.Fluessig AndAlso IsNumeric(AktuellerDünger.Dichte), AktuellerDünger.Dichte, 1)
            Ngesamt = AktuellerDünger.NGehalt * AktuelleBuchung.GrundMenge / 100 * d
            Nwirksam = AktuellerDünger.NWirksamkeit * Ngesamt
            Pgesamt = AktuellerDünger.PGehalt * AktuelleBuchung.GrundMenge / 100 * d
            Kgesamt = AktuellerDünger.KGehalt * AktuelleBuchung.GrundMenge / 100 * d
            Mggesamt = AktuellerDünger.MgGehalt * AktuelleBuchung.GrundMenge / 100 * d
        Else
            ShowOrganisch = New GridLength(0)
            Ngesamt = Nothing
            Nwirksam = Nothing
            Pgesamt = Nothing
            Kgesamt = Nothing
            Mggesamt = Nothing
        End If
        ' The result properties are auto-properties without notification, so every one is
        ' announced here.
        OnPropertyChanged("Ngesamt")
        OnPropertyChanged("Nwirksam")
        OnPropertyChanged("Pgesamt")
        OnPropertyChanged("Kgesamt")
        OnPropertyChanged("Mggesamt")
        OnPropertyChanged("ShowOrganisch")

    End Sub

    Public Property ShowOrganisch As GridLength Implements IDungInhalt.ShowOrganisch
    Public Property Ngesamt As Double? Implements IDungInhalt.Ngesamt
    Public Property Nwirksam As Double? Implements IDungInhalt.Nwirksam

    Public Property Pgesamt As Double? Implements IDungInhalt.Pgesamt

    Public Property Kgesamt As Double? Implements IDungInhalt.Kgesamt

    Public Property Mggesamt As Double? Implements IDungInhalt.Mggesamt

    ''' <summary>
    ''' True by default, so amounts count as per hectare. Changing the mode re-reads the same
    ''' _Aufwand in the new mode through MengeRechnen.
    ''' </summary>
    Private _haBezug As Boolean = True
    Public Overrides Property HaBezug As Boolean
        Get
            Return _haBezug

        End Get
        Set(value As Boolean)
            _haBezug = value
            MengeRechnen()
        End Set
    End Property

    Public ReadOnly Property Fläche As Double
        Get
            Return Parent.EinsatzFläche
        End Get
    End Property


    ''' <summary>
    ''' The flags stay False until the binding asks Item for that column, so DatenOK is False until
    ''' all three have been checked.
    ''' </summary>
    Private bMenge As Boolean
    Private bPreis As Boolean
    Private bMittel As Boolean
    Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
        Get
            Dim MsgText As String = ""
            Select Case columnName
                Case "Menge"
                    bMenge = WertCheck(AktuelleBuchung?.Menge, MsgText, 0, True, False, Nothing, Nothing)
                Case "Preis"
                    ' When costs are not recorded, the price always counts as valid.
                    If DModell.AktuelleSettings.KostenErfassen Then
                        bPreis = WertCheck(AktuelleBuchung?.Preis, MsgText, 0, True, False, Nothing, Nothing)
                    Else
                        bPreis = True
                    End If
                Case "AktuellerDünger"
                    bMittel = ObjektCheck(AktuellerDünger, MsgText)

            End Select
            ' Every column query lets the parent re-run its overall check with the updated flags.
            Parent.DatenCheck()
            Return MsgText
        End Get
    End Property

    Public ReadOnly Property [Error] As String Implements IDataErrorInfo.[Error]
        Get
            Return ""
        End Get
    End Property

    Public Overrides Function DatenOK() As Boolean
        ' All three flags must be True.
        Return bMenge And bPreis And bMittel

    End Function

End Class
