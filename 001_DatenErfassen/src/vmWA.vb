' View model for the water-application detail of a parent booking (VMBuchen). The constructor
' builds three views: water items sorted by name, the parent's details narrowed to visible
' MdDetail items, and stored Sammelbuchung templates sorted by comment. AktuelleBuchung lazily
' finds or creates the single WaDetail and seeds the entered amount and the per-hectare mode from
' it. Menge, HaBezug, AktuellesWasser and area changes all pass through MengeRechnen, which writes
' the stored amount and the display text. IDataErrorInfo checks set per-field flags that DatenOK
' combines, and templates can be created, applied and deleted.
Imports System.ComponentModel
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.Stuff

Public Class vmWA
        Inherits DetailMaster
        Implements IDataErrorInfo
    ''' <summary>
    ''' Parent must be assigned first because MittelView wraps Parent.Daten.Details. WasserView gets
    ''' no filter here; FiltereWasser sets it on the first read of AktuelleBuchung.
    ''' </summary>
    Public Sub New(p As VMBuchen)
        Parent = p
        WasserView = New ListCollectionView(DModell.Betriebsmittel.Wasser.WasserListe.DataCollection)
        WasserView.SortDescriptions.Add(New SortDescription("Name", System.ComponentModel.ListSortDirection.Ascending))

        MittelView = New System.Windows.Data.ListCollectionView(Parent.Daten.Details)
        ' Hides every entry that is not an MdDetail, including the WaDetail kept in the same
        ' collection.
        MittelView.Filter = AddressOf MDFilter.Filter

        VorlagenView = New ListCollectionView(DModell.Buchungen.Sammelbuchungen.SammelbuchungsListe.DataCollection)
        VorlagenView.SortDescriptions.Add(New SortDescription("Kommentar", ComponentModel.ListSortDirection.Ascending))
        VorlagenFilterAnwenden()
    End Sub

    ''' <summary>
    ''' Assigning Filter makes the view re-evaluate its items. It is called after
    ''' WassFilter.RefWasser has been set, so the booked water stays listed.
    ''' </summary>
    Private Sub FiltereWasser()
        WasserView.Filter = AddressOf WassFilter.Filter
    End Sub
    Private MDFilter As New DüngerFilter
    Private WassFilter As New WasserFilter

    Public Property WasserView As ListCollectionView

    Public Property MittelView As ListCollectionView

    ''' <summary>
    ''' On new bookings only, this adopts the combination's default activity, unless the combination
    ''' has none or its id equals KeyFunktionen.PS_Sonstige_ID.
    ''' </summary>
    Public Overrides Sub MaschinenKombi(Kombi As GrundDaten.MaschinenKombinationen.MaschinenKombi)
        If Kombi Is Nothing Then Exit Sub
        If Parent.IstNeuBuchung AndAlso Not Kombi.Standardtaetigkeit Is Nothing AndAlso
           Not Kombi.Standardtaetigkeit.Id = Guid.Parse(KeyFunktionen.PS_Sonstige_ID) Then
            Parent.Taetigkeit = Kombi.Standardtaetigkeit
        End If
    End Sub
    Private KultGruppen As List(Of GrundDaten.KulturGruppen.KulturGruppe)
    ''' <summary>
    ''' Only the first group is used, both for the template filter and later as the new template's
    ''' culture group. An empty list clears the filter's group. KGruppen must not be Nothing,
    ''' because Count is read.
    ''' </summary>
    Public Overrides Sub GewählteKulturGruppen(KGruppen As List(Of GrundDaten.KulturGruppen.KulturGruppe), Optional Kultur As GrundDaten.Kulturen.Kultur = Nothing)
        KultGruppen = KGruppen
        If KultGruppen.Count > 0 Then
            VorlagenFilt.KulturGruppe = KultGruppen(0)
        Else
            VorlagenFilt.KulturGruppe = Nothing
        End If
        VorlagenFilterAnwenden()
        OnPropertyChanged("HatKulturGruppe")
    End Sub

    Public Overrides Sub OnFlaechenänderung()
        MengeRechnen()
    End Sub

    Public Overrides ReadOnly Property Detail As Buchen.BuchungsDetailElementMaster
        Get
            Return _AktBuchung
        End Get
    End Property

    Public ReadOnly Property HatAktuelleVorlage As Boolean
        Get
            Return Not AktuelleVorlage Is Nothing
        End Get
    End Property

    Private _AktBuchung As Buchen.WaDetail
    ''' <summary>
    ''' On the first read, the getter scans the parent's details for a WaDetail, and without an Exit
    ''' For the last one found wins. A stored GesamtMenge switches to total mode with that total.
    ''' Otherwise the amount is GrundMenge / DosierEH.Faktor in per-hectare mode, e.g. 500 / 10 =
    ''' 50. If none is found, a new WaDetail is added and the area and activity are set to water
    ''' application.
    ''' </summary>
    Public Property AktuelleBuchung As Buchen.WaDetail
        Get
            If _AktBuchung Is Nothing Then
                For Each WD In Parent.Daten.Details
                    If TypeOf (WD) Is Buchen.WaDetail Then
                        _AktBuchung = CType(WD, Buchen.WaDetail)
                        WassFilter.RefWasser = CType(_AktBuchung.Mittel, Betriebsmittel.Wasser)
                        If WD.GesamtMenge.HasValue Then
                            _Aufwand = _AktBuchung.GesamtMenge
                            _haBezug = False
                        Else
                            _Aufwand = _AktBuchung.GrundMenge / _AktBuchung.Mittel.DosierEH.Faktor
                            _haBezug = True
                        End If
                    End If
                Next
                If _AktBuchung Is Nothing Then
                    _AktBuchung = New Buchen.WaDetail(Buchen.WADetails.Instance(Nothing))
                    Parent.Daten.Details.Add(_AktBuchung)
                    Parent.Daten.Bereich = Buchen.BuchungsBereich.Wassergabe
                    Parent.Taetigkeit = DModell.Grunddaten.Arbeitsgaenge.GetElement(
 KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Arbeitsgang, Arbeitstaetigkeit.WasserBerechnung, Nothing))

                End If
                FiltereWasser()
                ' A single candidate is selected automatically. The setter re-enters this getter,
                ' but _AktBuchung is already set by then, so the lazy block does not run again.
                If WasserView.Count = 1 Then AktuellesWasser = CType(WasserView.Cast(Of Object)().First(), Betriebsmittel.Wasser)
            End If
            Return _AktBuchung
        End Get
        Set(value As Buchen.WaDetail)
            _AktBuchung = value
        End Set
    End Property

    ''' <summary>
    ''' The getter reads the per-hectare Menge in per-hectare mode and GesamtMenge otherwise. The
    ''' setter stores the entry as the raw amount, with Nothing becoming 0, and recalculates.
    ''' </summary>
    Public Overloads Property Menge As Double?
        Get
            If HaBezug Then
                Return AktuelleBuchung.Menge
            Else
                Return AktuelleBuchung.GesamtMenge
            End If
        End Get
        Set(value As Double?)
            _Aufwand = If(value, 0)
            MengeRechnen()
        End Set
    End Property

    Public Overloads Property Preis As Double?
        Get
            Return AktuelleBuchung.Preis
        End Get
        Set(value As Double?)
            AktuelleBuchung.Preis = value
            OnPropertyChanged("Preis")
        End Set
    End Property

    Public Property AktuellesWasser As Betriebsmittel.Wasser
        Get
            Return CType(AktuelleBuchung.Mittel, Betriebsmittel.Wasser)
        End Get
        Set(value As Betriebsmittel.Wasser)
            AktuelleBuchung.Mittel = value

            ' New bookings take a default price of GrundPreis × PreisEH.Faktor, e.g. 2 × 1000 =
            ' 2000. Existing bookings keep their stored price. A Nothing water makes the
            ' null-conditional test fail, so no price is set.
            If Parent.IstNeuBuchung AndAlso AktuellesWasser?.GrundPreis.HasValue Then
                AktuelleBuchung.Preis = AktuellesWasser.GrundPreis * AktuellesWasser.PreisEH.Faktor

            End If
            OnPropertyChanged("AktuellesWasser")
            MengeRechnen()
            OnPropertyChanged("Menge")
        End Set
    End Property

    Private _Aufwand As Double
    Public Property AusbringMenge As String
    Public ReadOnly Property ZeigeFertikation As Boolean
        Get

            Return True
        End Get
    End Property

    ''' <summary>
    ''' An area of 0 is treated as 1 so the division cannot fail. In per-hectare mode the entry is
    ''' stored as is, and the text shows the total, e.g. 20 × 3 ha = "60 m³ gesamt". In total mode
    ''' the entry is divided by the area and rounded to 3 places, e.g. 100 / 3 = 33.333 m³/ha.
    ''' </summary>
    Private Sub MengeRechnen()
        Dim F As Double = If(Fläche = 0, 1, Fläche)

        If HaBezug Then
            AktuelleBuchung.Menge = _Aufwand

            AusbringMenge = _Aufwand * F & " m³ gesamt"
        Else
            AktuelleBuchung.Menge = Math.Round(_Aufwand / F, 3)
            AusbringMenge = AktuelleBuchung.Menge & " m³/ha"
        End If
        OnPropertyChanged("AusbringMenge")
    End Sub
    ''' <summary>
    ''' Starts in per-hectare mode until a loaded detail with GesamtMenge switches it off.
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
    ''' Each check writes its message into err by reference and updates its flag. The price is only
    ''' checked when cost capture is on; otherwise it passes. Parent.DatenCheck runs for every
    ''' queried column, including ones not listed here.
    ''' </summary>
    Default Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
        Get
            Dim err As String = ""
            Select Case columnName
                Case NameOf(Menge)
                    bMenge = Prüfen.WertCheck(AktuelleBuchung?.Menge, err, 0, True, False, Nothing, Nothing)
                Case NameOf(Preis)
                    If DModell.AktuelleSettings.KostenErfassen Then
                        bPreis = Prüfen.WertCheck(AktuelleBuchung?.Preis, err, 0, True, False, Nothing, Nothing)
                    Else
                        bPreis = True
                    End If
                Case NameOf(AktuellesWasser)
                    bMittel = Prüfen.ObjektCheck(AktuellesWasser, err)
            End Select
            Parent.DatenCheck()
            Return err
        End Get
    End Property
    Private bMenge As Boolean
    Private bPreis As Boolean
    Private bMittel As Boolean
    ''' <summary>
    ''' The flags start False, so the result stays False until the binding has queried all three
    ''' columns and each check has passed.
    ''' </summary>
    Public Overrides Function DatenOK() As Boolean
        Return bMenge And bPreis And bMittel
    End Function


    Public Property AktuellesMittel As Buchen.MdDetail

    ''' <summary>
    ''' An existing detail is edited as a clone, so cancelling leaves the original untouched. On OK,
    ''' the original is swapped for the edited clone, or the new detail is added. HatMittel is
    ''' raised whatever the dialog returns.
    ''' </summary>
    Public Sub OnMDEdit(Neu As Boolean)
        Dim vm As New vmMdDetail(False) With {.Parent = Parent}
        If Neu Then
            vm.AktuelleBuchung = New Buchen.MdDetail(Buchen.MDDetails.Instance(DModell))
        Else
            vm.AktuelleBuchung = CType(AktuellesMittel.Clone(Nothing), Buchen.MdDetail)
        End If
        Dim fwp As New DatenErfassen.fwpMDwaehlen With {.DataContext = vm}
        If fwp.ShowDialog = True Then
            If Not Neu Then
                Parent.Daten.Details.Remove(AktuellesMittel)
            End If
            Parent.Daten.Details.Add(vm.AktuelleBuchung)
            Parent.Daten.Taetigkeit = DModell.Grunddaten.Arbeitsgaenge.GetElement(
                KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Arbeitsgang, Arbeitstaetigkeit.DüngerStreuen, Nothing))
        End If
        OnPropertyChanged("HatMittel")
    End Sub

    Public ReadOnly Property HatVorlagen As Boolean
        Get
            Return VorlagenView.Count > 0
        End Get
    End Property
    Public Property VorlageName As String

    Public ReadOnly Property HatKulturGruppe As Boolean
        Get
            Return KultGruppen IsNot Nothing AndAlso KultGruppen.Count > 0
        End Get
    End Property
    ''' <summary>
    ''' This runs only when a culture group is known. The detail loop runs backwards so that
    ''' removing items does not shift entries not yet visited. Water details and deleted details are
    ''' dropped, and the rest get new ids. The filter is reapplied even when the dialog is
    ''' cancelled.
    ''' </summary>
    Public Sub OnVorlageErstellen()
        If HatKulturGruppe Then
            Dim fwp As New DatenErfassen.fwpVorlageAnlegen With {.DataContext = Me}
            If fwp.ShowDialog = True Then
                Dim S = CType(Parent.Daten.Clone(Nothing), Buchen.Sammelbuchung)
                For d = S.Details.Count - 1 To 0 Step -1
                    Dim D1 = S.Details(d)
                    If TypeOf (D1) Is Buchen.WaDetail Then
                        S.Details.Remove(D1)
                    Else
                        If D1.geloescht Then S.Details.Remove(D1) Else D1.CreateNewId()
                    End If
                Next
                S.CreateNewId()
                S.Zuordnungen.Clear()
                S.Anzeigen = True
                S.Kommentar = VorlageName
                S.Bereich = Buchen.BuchungsBereich.VorlageFertigation
                S.VorlageKulturgruppe = KultGruppen(0)
                S.Speichern(True, True, Nothing)
            End If
            VorlagenFilterAnwenden()
        End If

    End Sub
    Public Property VorlagenView As ListCollectionView

    Public Sub OnVorlageWaehlen()
        Dim fwp As New DatenErfassen.fwpVorlagenwahl With {.DataContext = Me}
        If fwp.ShowDialog = True Then
            OnVorlageAnwenden()
        End If
    End Sub
    ''' <summary>
    ''' Expects AktuelleVorlage to have been set by the selection dialog. A PSRahmenDetail is copied
    ''' only when the booking has none, and its rating is cleared. Every other detail is cloned
    ''' under a new id. The template is deselected afterwards.
    ''' </summary>
    Public Sub OnVorlageAnwenden()
        For Each BD In AktuelleVorlage.Details
            If TypeOf (BD) Is Buchen.PSRahmenDetail Then
                Dim PS = CType(BD.Clone(Nothing), Buchen.PSRahmenDetail)
                Dim bOK As Boolean
                For Each det In Parent.Daten.Details
                    If TypeOf det Is Buchen.PSRahmenDetail Then bOK = True
                Next
                If Not bOK Then
                    PS.Bewertung = Nothing
                    PS.BewertungsDatum = Nothing
                    PS.CreateNewId()
                    Parent.Daten.Details.Add(PS)
                End If
            Else
                Dim Buch = BD.Clone(Nothing)
                Buch.CreateNewId()
                Parent.Daten.Details.Add(Buch)
            End If
        Next
        AktuelleVorlage = Nothing
        OnPropertyChanged("HatMittel")
    End Sub

    ''' <summary>
    ''' The template is only flagged deleted and saved, then the filter is reassigned so the view
    ''' re-evaluates.
    ''' </summary>
    Public Sub OnVorlageDelete()
        If MsgBox("Vorlage löschen?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "DorreTec") = MsgBoxResult.Yes Then
            AktuelleVorlage.geloescht = True
            AktuelleVorlage.Speichern(True, True, Nothing)
            VorlagenFilterAnwenden()

        End If

    End Sub

    Private VorlagenFilt As New VorlagenFilter
    ''' <summary>
    ''' The area is always the fertigation-template area. Reassigning Filter refreshes the view, and
    ''' HatVorlagen is raised because the count may have changed.
    ''' </summary>
    Private Sub VorlagenFilterAnwenden()

        VorlagenFilt.Bereich = Buchen.BuchungsBereich.VorlageFertigation
        VorlagenView.Filter = AddressOf VorlagenFilt.Filter
        OnPropertyChanged("HatVorlagen")
    End Sub


    Private _AktuelleVorlage As Buchen.Sammelbuchung
    Public Property AktuelleVorlage As Buchen.Sammelbuchung
        Get
            Return _AktuelleVorlage
        End Get
        Set(value As Buchen.Sammelbuchung)
            _AktuelleVorlage = value
            OnPropertyChanged("AktuelleVorlage")
            OnPropertyChanged("HatAktuelleVorlage")
        End Set
    End Property

    Public ReadOnly Property HatMittel As Boolean
        Get
            Return MittelView.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' A detail with an Id is only flagged deleted, and its view is refreshed by reassigning the
    ''' filter. A detail without an Id is removed from the collection outright.
    ''' </summary>
    Public Sub OnMDDelete()
        If Not AktuellesMittel Is Nothing Then
            If Prüfen.Rückfrage(Nothing) Then

                If AktuellesMittel.Id.HasValue Then
                    AktuellesMittel.geloescht = True
                    MittelView.Filter = AddressOf MDFilter.Filter
                Else
                    Parent.Daten.Details.Remove(AktuellesMittel)
                End If
                OnPropertyChanged("HatMittel")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows water items marked Anzeigen plus the one referenced by the booking, so a hidden water
    ''' already in use stays selectable. Items that are not water are excluded.
    ''' </summary>
    Public Class WasserFilter
        Public RefWasser As Betriebsmittel.Wasser
        Public Function Filter(item As Object) As Boolean
            Dim WD = TryCast(item, Betriebsmittel.Wasser)
            If WD IsNot Nothing Then
                Return WD.Anzeigen OrElse WD Is RefWasser
            End If
            Return False
        End Function
    End Class

    Public Class DüngerFilter

        Public Function Filter(item As Object) As Boolean
            Dim WD = TryCast(item, Buchen.MdDetail)
            If WD IsNot Nothing Then
                Return WD.Anzeigen
            End If
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Always returns an empty string; all validation happens per column in Item.
    ''' </summary>
    Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
        Get
            Return ""
        End Get
    End Property
End Class
