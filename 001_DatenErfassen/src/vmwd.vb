' View model for the Wirtschaftsdünger detail of a booking held by a parent VMBuchen. It finds or
' creates the WdDetail among the parent's details, and exposes a filtered activity view and a
' filtered, name-sorted manure view. Menge, HaBezug, AktuellerWD and area changes all lead into
' MengeRechnen, which converts the entered amount between per-hectare and total using the parent's
' area, builds the AusbringMenge text and recomputes the nutrient totals. Validation through
' IDataErrorInfo sets three flags that DatenOK combines, and every check also calls
' Parent.DatenCheck.
Imports System.ComponentModel
Imports Datenmodel
Imports Datenmodel.GrundDaten.Arbeitsgaenge
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.GrundDaten
Imports Datenmodel.Stammdaten
Imports Datenmodel.Buchen
Imports Datenmodel.Stuff
Imports System.Windows.Data
Imports System.Windows

Public Class vmWD
    Inherits DetailMaster
    Implements IDataErrorInfo, IDungInhalt

    ''' <summary>
    ''' One shared filter instance whose RefWD is set to the booking's current manure, so that entry
    ''' stays visible even when the filter would otherwise hide it.
    ''' </summary>
    Private WDFilter As New WDungFilter
    Sub New(p As VMBuchen)
        Parent = p
        VerfahrenView = New ListCollectionView(DModell.Grunddaten.Arbeitsgaenge.TaetigkeitsListe.DataCollection)
        Dim Filter As New VerfahrenFilter
        VerfahrenView.Filter = AddressOf Filter.Filter
        WirtschduengerView = New ListCollectionView(DModell.Betriebsmittel.Wirtschftsduenger.WDListe.DataCollection)
        WirtschduengerView.SortDescriptions.Add(New SortDescription("Name", ListSortDirection.Ascending))
        ShowOrganisch = New GridLength(1, GridUnitType.Star)
    End Sub

    Public Overrides Sub OnMittelFilterRefresh()
        FiltereWD()
    End Sub

    Private Sub FiltereWD()
        ' Assigning Filter makes the ListCollectionView re-evaluate its items, so this also acts
        ' as a refresh after RefWD changes.
        WirtschduengerView.Filter = AddressOf WDFilter.Filter
    End Sub

    Public Property WirtschduengerView As ListCollectionView

    Public Property VerfahrenView As ListCollectionView
    Public Overrides Sub MaschinenKombi(Kombi As MaschinenKombinationen.MaschinenKombi)
        If Kombi Is Nothing Then Exit Sub

        ' Only for a new booking does the combination's standard activity replace the parent's
        ' Taetigkeit, and not when it is missing or equals the PS_Sonstige_ID entry.
        If Parent.IstNeuBuchung AndAlso Not Kombi.Standardtaetigkeit Is Nothing AndAlso
    Kombi.Standardtaetigkeit.Id <> Guid.Parse(KeyFunktionen.PS_Sonstige_ID) Then
            Parent.Taetigkeit = Kombi.Standardtaetigkeit
        End If
    End Sub

    Public Overrides Sub OnFlaechenänderung()
        MengeRechnen()
    End Sub

    Public Overrides ReadOnly Property Detail As BuchungsDetailElementMaster
        Get
            Return _AktBuchung
        End Get
    End Property

    Private _AktBuchung As WdDetail
    Public Property AktuelleBuchung As WdDetail
        Get
            ' Lazy lookup over the parent's details; the loop does not exit early, so if several
            ' WdDetail entries exist the last one is adopted.
            If _AktBuchung Is Nothing Then
                For Each d In Parent.Daten.Details
                    If TypeOf d Is WdDetail Then
                        _AktBuchung = d
                        WDFilter.RefWD = _AktBuchung.Mittel
                        ' A set GesamtMenge means the entry was a total; otherwise the input is
                        ' GrundMenge divided by the dosing unit factor, e.g. GrundMenge 20000 with
                        ' factor 1000 gives an input of 20 per hectare.
                        If d.GesamtMenge.HasValue Then
                            _Aufwand = _AktBuchung.GesamtMenge
                            _haBezug = False
                        Else
                            _Aufwand = _AktBuchung.GrundMenge / _AktBuchung.Mittel.DosierEH.Faktor
                            _haBezug = True
                        End If
                    End If
                Next
            End If
            ' Without an existing detail, a new one is attached to the parent data, the booking
            ' area is set to Wirtschaftsdünger and the activity to the Arbeitsgang key with value
            ' 30.
            If _AktBuchung Is Nothing Then
                _AktBuchung = New WdDetail(WDDetails.Instance(DModell))
                Parent.Daten.Details.Add(_AktBuchung)
                Parent.Daten.Bereich = BuchungsBereich.Wirtschaftsdünger
                Parent.Taetigkeit = DModell.Grunddaten.Arbeitsgaenge.GetElement(Datenmodel.Stuff.KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Arbeitsgang, 30))
            End If
            ' Runs on every read of the property, so each access refreshes the manure view.
            FiltereWD()
            Return _AktBuchung
        End Get
        Set(value As WdDetail)
            _AktBuchung = value
        End Set
    End Property
    Public Property Menge As Double?
        Get
            If HaBezug Then
                Return AktuelleBuchung?.Menge
            End If
            Return AktuelleBuchung.GesamtMenge
        End Get
        Set(value As Double?)
            ' An empty input is stored as 0; whether it means per hectare or total depends on
            ' HaBezug when MengeRechnen runs.
            _Aufwand = If(value, 0)
            MengeRechnen()
        End Set
    End Property
    Public Property Preis As Double?
        Get
            Return AktuelleBuchung?.Preis
        End Get
        Set(value As Double?)
            AktuelleBuchung.Preis = value
            Me.OnPropertyChanged("Preis")
        End Set
    End Property

    Public Property AktuellerWD As WirtschaftsDuenger
        Get
            Return AktuelleBuchung?.Mittel
        End Get
        Set(value As WirtschaftsDuenger)
            AktuelleBuchung.Mittel = value
            ' The price is preset only for new bookings, as GrundPreis times the price unit
            ' factor, e.g. 2.5 with factor 10 gives 25; existing bookings keep their price.
            If Parent.IstNeuBuchung AndAlso Not AktuellerWD Is Nothing AndAlso Not AktuellerWD.GrundPreis Is Nothing Then
                AktuelleBuchung.Preis = value.GrundPreis * value.PreisEH.Faktor
            End If
            MengeRechnen()
            Me.OnPropertyChanged("Preis")
            Me.OnPropertyChanged("AktuellerWD")
        End Set
    End Property
    Public Property AusbringMenge As String
    Private Sub MengeRechnen()
        ' An area of 0 counts as 1 ha to avoid division by zero. Example with area 2.5: in total
        ' mode an input of 30 stores Menge 12 and shows "12 <unit>/ha"; in per-hectare mode an
        ' input of 12 stores 12 and shows "30 <unit> gesamt".
        Dim fläch As Double = If(Fläche = 0, 1, Fläche)
        If HaBezug Then
            AktuelleBuchung.Menge = _Aufwand
            If Not _AktBuchung.Mittel Is Nothing Then AusbringMenge = (_Aufwand * fläch) & " " & _AktBuchung.Mittel.DosierEH.Name & " gesamt"
        Else
            AktuelleBuchung.Menge = Math.Round(_Aufwand / fläch, 3)
            If Not _AktBuchung.Mittel Is Nothing Then AusbringMenge = AktuelleBuchung.Menge & " " & _AktBuchung.Mittel.DosierEH.Name & "/ha"
        End If
        OnPropertyChanged("AusbringMenge")
        Dim WD As WirtschaftsDuenger = Nothing
        If Not _AktBuchung.Mittel Is Nothing Then WD = TryCast(_AktBuchung.Mittel, WirtschaftsDuenger)
        If Not WD Is Nothing Then
            ' Nutrient totals use the detail's GrundMenge times each content value divided by
            ' 1000, e.g. NGehalt 5 with GrundMenge 20000 gives 100. They are reset to Nothing when
            ' no manure is selected.
            Ngesamt = WD.NGehalt * AktuelleBuchung.GrundMenge / 1000
            Nwirksam = WD.Nwirksam("A") * AktuelleBuchung.GrundMenge / 1000
            Pgesamt = WD.PGehalt * AktuelleBuchung.GrundMenge / 1000
            Kgesamt = WD.KGehalt * AktuelleBuchung.GrundMenge / 1000
            Mggesamt = WD.MgGehalt * AktuelleBuchung.GrundMenge / 1000
        Else
            Ngesamt = Nothing
            Nwirksam = Nothing
            Pgesamt = Nothing
            Kgesamt = Nothing
            Mggesamt = Nothing
        End If
        OnPropertyChanged("Ngesamt")
        OnPropertyChanged("Nwirksam")
        OnPropertyChanged("Pgesamt")
        OnPropertyChanged("Kgesamt")
        OnPropertyChanged("Mggesamt")
    End Sub
    Private _Aufwand As Double
    ''' <summary>
    ''' The default True means a freshly created detail starts in per-hectare mode.
    ''' </summary>
    Private _haBezug As Boolean = True
    Public Overrides Property HaBezug As Boolean
        Get
            Return _haBezug
        End Get
        Set(value As Boolean)
            ' Switching the mode reinterprets the stored _Aufwand rather than converting it, e.g.
            ' an input of 30 as a total becomes 30 per hectare.
            _haBezug = value
            MengeRechnen()
        End Set
    End Property

    Public ReadOnly Property Fläche As Double
        Get
            Return Parent.EinsatzFläche
        End Get
    End Property

    Public Overloads ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
        Get
            ' Each queried column updates its flag and returns the message filled by the Prüfen
            ' check. The price counts as valid whenever cost capture is off.
            Dim Msg As String = ""
            Select Case columnName
                Case NameOf(Menge) : bMenge = Prüfen.WertCheck(AktuelleBuchung?.Menge, Msg)
                Case NameOf(Preis) : If DModell.AktuelleSettings.KostenErfassen Then bPreis = Prüfen.WertCheck(AktuelleBuchung?.Preis, Msg) Else bPreis = True
                Case NameOf(AktuellerWD) : bMittel = Prüfen.ObjektCheck(AktuellerWD, Msg)
            End Select

            ' Called after every column query so the parent can re-evaluate its overall state with
            ' the updated flags.
            Parent.DatenCheck()
            Return Msg
        End Get
    End Property
    Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
        Get
            Return ""
        End Get
    End Property
    Public Property ShowOrganisch As GridLength Implements IDungInhalt.ShowOrganisch
    Public Property Ngesamt As Double? Implements IDungInhalt.Ngesamt
    Public Property Nwirksam As Double? Implements IDungInhalt.Nwirksam
    Public Property Pgesamt As Double? Implements IDungInhalt.Pgesamt
    Public Property Kgesamt As Double? Implements IDungInhalt.Kgesamt
    Public Property Mggesamt As Double? Implements IDungInhalt.Mggesamt
    Public Overrides Function DatenOK() As Boolean
        ' And evaluates all three flags. Since they start False, the result stays False until
        ' Menge, Preis and AktuellerWD have each passed a check through Item.
        Return bMenge And bPreis And bMittel
    End Function
    Public Overrides Sub GewählteKulturGruppen(KGruppen As List(Of KulturGruppen.KulturGruppe), Optional Kultur As Kulturen.Kultur = Nothing)
    End Sub

    Private bMenge As Boolean

    Private bPreis As Boolean

    Private bMittel As Boolean

    Public Class VerfahrenFilter
        Public Function Filter(item As Object) As Boolean
            Dim AG As Datenmodel.GrundDaten.Arbeitsgaenge.Arbeitsgang = TryCast(item, Datenmodel.GrundDaten.Arbeitsgaenge.Arbeitsgang)
            ' Keeps only Arbeitsgang items with Bereich "W" and Anzeigen set, excluding the one
            ' named "beweiden".
            Return Not AG Is Nothing AndAlso AG.Bereich = "W" AndAlso AG.Anzeigen AndAlso AG.Name <> "beweiden"
        End Function
    End Class

    Public Class WDungFilter
        Public RefWD As WirtschaftsDuenger
        Public Function Filter(item As Object) As Boolean
            Dim WD As WirtschaftsDuenger = TryCast(item, WirtschaftsDuenger)
            ' AndAlso binds tighter than OrElse, so RefWD is always accepted. Any other item needs
            ' a ReferenzTyp and a type, Anzeigen set, and a type Id other than 104 and -998.
            Return WD IsNot Nothing AndAlso WD.ReferenzTyp IsNot Nothing AndAlso WD.WirtschaftsduengerTyp IsNot Nothing AndAlso WD.Anzeigen AndAlso WD.WirtschaftsduengerTyp.Id <> 104 AndAlso WD.WirtschaftsduengerTyp.Id <> -998 OrElse RefWD Is WD
        End Function
    End Class
End Class
