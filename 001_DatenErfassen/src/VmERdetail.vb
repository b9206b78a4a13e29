' Detail view model for one entry of a parent vmER booking. It wraps an ErDetail record in Daten,
' offers the products, packagings, usage numbers and usage types that fit the parent's reference
' culture, and converts an entered quantity into the stored quantities. The constructor fills the
' lists and sets the catalogue group on both filter objects before attaching them to the views.
' Changes to quantity, packaging or per-hectare mode all run MengeRechnen, which writes
' GrundMenge, GesamtMenge and Gebinde back into Daten. Validation through IDataErrorInfo sets
' flags that DatenOK combines.
Imports System.Collections.Generic
Imports Datenmodel
Imports Datenmodel.Buchen
Imports Datenmodel.GrundDaten.KulturVerpackungen
Imports Datenmodel.GrundDaten.Verpackungen
Imports Datenmodel.Stammdaten.Einheiten
Imports System.Windows.Data

Public Class VmERdetail
    Inherits ViewModelMaster
    Implements System.ComponentModel.IDataErrorInfo

#Region "Felder"
    Property PreisEH As Einheit
    ''' <summary>
    ''' Represents "no packaging" in VerpackungsListe; selecting it stores Nothing in
    ''' Daten.Verpackung, and the getter maps Nothing back to this object.
    ''' </summary>
    Dim OhneVerP As Verpackung
#End Region

#Region "Construktor"
    Public Sub New(P As vmER)
        Parent = P
        'erstelle die Liste der anbaubaren Produkte
        Dim Produkte = DModell.Grunddaten.Kulturen.KulturListe.Values.Where(
            Function(K)
                Return K.ParentKultur Is Parent.RefKultur
            End Function)
        ' The reference culture comes first, then its child cultures; the entry's own culture is
        ' appended only if missing, so the current choice stays selectable.
        ProduktListe.Add(Parent.RefKultur)
        For Each prod In Produkte
            ProduktListe.Add(prod)
        Next
        If Parent.Satzkultur IsNot Nothing AndAlso Not ProduktListe.Contains(Parent.Satzkultur) Then
            ProduktListe.Add(Parent.Satzkultur)
        End If

        Dim EH = Parent.RefKultur.DosierEH
        PreisEH = Parent.RefKultur.PreisEH
        'erstelle verpackungsliste
        OhneVerP = New Verpackung(Nothing) With {.DosierEH = Parent.RefKultur.DosierEH}
        VerpackungsListe.Add(OhneVerP)

        For Each vp In DModell.Grunddaten.KulturVerpackungen.KulturVerpackungsListe.Values.Where(Function(V) V.Anzeigen AndAlso V.Kultur Is Parent.RefKultur)
            VerpackungsListe.Add(vp.Verpackung)
        Next
        ' Gruppe stays 0 when no branch sets it, e.g. a non-forage culture whose category key is
        ' not "O"; the views then show only items with Katalog 0. Forage gives 2, category "O"
        ' gives 3, and AltId 73 gets group 73.
        Dim Gruppe As Integer
        If Parent.RefKultur.Futterbau Then
            'gruppe FB
            Gruppe = 2
        Else
            If Parent.RefKultur.Kulturgruppe.KulturKategorie.Key = "O" Then
                If Parent.RefKultur.AltId = 73 Then
                    Gruppe = 73
                Else
                    'gruppe Gemüse
                    Gruppe = 3
                End If
            End If
        End If
        TypFilter.Gruppe = Gruppe
        NummerFilter.Gruppe = Gruppe

        ' Gruppe is set before the filters are attached, because assigning Filter refreshes the
        ' views; changing Gruppe afterwards would not refresh them.
        FiltereListen()
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Aktuelle Verpackung
    ''' </summary>
    Public Property AktuellePackung As Verpackung
        Get
            If Daten.Verpackung Is Nothing Then
                Return OhneVerP
            Else
                Return Daten.Verpackung
            End If
        End Get
        Set(value As Verpackung)
            If value Is OhneVerP Then
                Daten.Verpackung = Nothing
                ' The price unit follows the packaging: with none it is the culture's price unit,
                ' otherwise the packaging's dosage unit.
                PreisEH = Parent.RefKultur.PreisEH
            Else
                Daten.Verpackung = value
                PreisEH = value.DosierEH
            End If
            'mengeninfo
            MengeRechnen()
            OnPropertyChanged("PreisEH")
        End Set
    End Property

    Public Property Parent As vmER

    Public Property Daten As ErDetail

    Property VerpackungsListe As New List(Of Verpackung)

    Dim _Menge As Double
    Public Property Menge As Double
        Get
            ' Zero counts as "not loaded", so a quantity of 0 re-reads Daten on every access.
            If _Menge = 0 Then GetMenge()
            Return _Menge
        End Get
        Set(value As Double)
            _Menge = value
            MengeRechnen()
        End Set
    End Property

    Dim _HaBezug As Boolean?
    ''' <summary>
    ''' Alternativ, ob sich die Menge auf den Betrieb bezieht
    ''' </summary>
    Public Property HaBezug As Boolean
        Get
            ' Decided once and cached. An existing booking without GesamtMenge gives True, meaning
            ' the quantity is per hectare. A new booking, or one with a stored total, gives False.
            If _HaBezug Is Nothing Then
                If Daten.GesamtMenge Is Nothing AndAlso Not Parent.IstNeubuchung Then
                    _HaBezug = True
                Else
                    _HaBezug = False
                End If
            End If
            Return _HaBezug
        End Get
        Set(value As Boolean)
            _HaBezug = value
            MengeRechnen()
        End Set
    End Property
    Public Property NutzungsTyp As Stammdaten.NutzungsTypen.NutzungsTyp
        Get
            Return Daten.NutzungsTyp
        End Get
        Set(value As Stammdaten.NutzungsTypen.NutzungsTyp)
            Daten.NutzungsTyp = value
        End Set
    End Property

    ''' <summary>
    ''' Priority is Gebinde, then GesamtMenge, then Menge. Taking GesamtMenge forces per-hectare
    ''' mode off, since that value is a total.
    ''' </summary>
    Private Sub GetMenge()
        'mengen zurückholen
        If Daten.Gebinde > 0 Then
            _Menge = Daten.Gebinde
        ElseIf Daten.GesamtMenge IsNot Nothing Then
            _Menge = Daten.GesamtMenge
            _HaBezug = False
            'wenn vorhanden aus Gesamtmengen EH rechnen
        Else
            _Menge = Daten.Menge
        End If
    End Sub

    Dim Gebinde As Double?
    Dim bMenge, bPreis, bVerfahren As Boolean

    Public Property MengenInfo As String
    Public Property MengenInfo2 As String
    ''' <summary>
    ''' Funktion für Anzeige von Mengeninformationen aktualisieren
    ''' </summary>
    Protected Friend Sub MengeRechnen() 'Friend wg timer
        'aktuelle menge
        If _Menge = 0 Then
            GetMenge()
        End If
        ' With a quantity of 0, Daten is left untouched, but the display notices are still raised.
        If _Menge > 0 Then
            'bearbeitungsfläche, nicht die bezogene Fläche aufder Kultur, die für Dünger relevant sein kann
            Dim Fläche = If(Parent.Fläche = 0, 1, Parent.Fläche)
            'gebindemengen
            Dim GebMng As Double, Kürzel As String
            'verpackung?
            If AktuellePackung.Menge > 0 Then
                ' Example: 4 packages of size 25 with Gewichtung 1 give GebMng 100 in the
                ' packaging's dosage unit, and Gebinde keeps the 4.
                GebMng = (_Menge * AktuellePackung.Menge * Parent.Gewichtung)
                Kürzel = AktuellePackung.DosierEH.Name
                'gebindemenge als untermenge setzen, wenn 
                Gebinde = _Menge
            Else
                Gebinde = Nothing
                GebMng = _Menge
                Kürzel = AktuellePackung.DosierEH.Name
            End If
            MengenInfo = GebMng & " " & Kürzel
            'gesamtmenge zur bearbeitungsfläche
            If HaBezug Then
                ' Per-hectare mode: GebMng is already per hectare. Example: GebMng 100 on 2 ha
                ' stores GrundMenge 100 times Faktor, and the info shows "200 … ges".
                Daten.GrundMenge = GebMng * AktuellePackung.DosierEH.Faktor
                'Anm.: DOSIER-EH eingebeben!
                Daten.GesamtMenge = Nothing
                MengenInfo2 = CInt(GebMng * Fläche) & " " & Kürzel & " ges"
            Else
                ' Total mode: GebMng 100 on 2 ha with Faktor 1 gives GrundMenge 50 and GesamtMenge
                ' 100, and the info shows "50 …/ha".
                Daten.GrundMenge = Math.Round(GebMng / Fläche * AktuellePackung.DosierEH.Faktor, 1)
                Daten.GesamtMenge = GebMng
                MengenInfo2 = CInt(GebMng / Fläche) & " " & Kürzel & "/ha"
            End If
            If Gebinde IsNot Nothing Then
                Daten.Gebinde = Gebinde
            Else
                Daten.Gebinde = 0
            End If
        End If

        OnPropertyChanged("MengenInfo")
        OnPropertyChanged("MengenInfo2")
    End Sub

    Public ReadOnly Property DatenOK As Boolean
        Get
            ' Both flags are only set when the indexer validates "Menge" or "Preis", so DatenOK
            ' stays False until the binding has checked them. The price counts only when costs are
            ' recorded.
            Return bMenge And (Not Parent.DModell.AktuelleSettings.KostenErfassen OrElse bPreis)
        End Get
    End Property
    Public Property Preis As Double?
        Get
            Return Daten.Preis
        End Get
        Set(value As Double?)
            Daten.Preis = value
        End Set
    End Property

    ''' <summary>
    ''' bearbeitungsgang / MASCHINENARBEIT / verfahren wählen
    ''' </summary>
    Public Property Verfahren As GrundDaten.Arbeitsgaenge.Arbeitsgang
        Get
            ' The task lives on the grandparent's data, so every detail of the same booking reads
            ' and writes the same value.
            Return Parent.Parent.Daten.Taetigkeit
        End Get
        Set(value As GrundDaten.Arbeitsgaenge.Arbeitsgang)
            Parent.Parent.Daten.Taetigkeit = value
        End Set
    End Property
#End Region

#Region "IDataerrorinfo"
    Default Public ReadOnly Property Item(columnName As String) As String Implements System.ComponentModel.IDataErrorInfo.Item
        Get
            Dim ergebnis = ""
            Select Case columnName
                Case "Menge"
                    ' Validating has side effects: it sets the matching flag and then raises
                    ' DatenOK.
                    bMenge = Prüfen.WertCheck(Menge, ergebnis, 0, True, False, Nothing, Nothing)
                Case "Preis"
                    ' When costs are not recorded, the price is not checked, bPreis keeps its old
                    ' value and no message is returned.
                    If Parent.DModell.AktuelleSettings.KostenErfassen Then bPreis = Prüfen.WertCheck(Preis, ergebnis, 0, True, False, Nothing, Nothing)
                Case "Verfahren"
                    bVerfahren = Prüfen.ObjektCheck(Verfahren, ergebnis)
            End Select
            OnPropertyChanged("DatenOK")
            Return ergebnis
        End Get
    End Property

    Public Property ProduktListe As New List(Of Grunddaten.Kulturen.Kultur)

    Public ReadOnly Property [Error] As String Implements System.ComponentModel.IDataErrorInfo.Error
        Get
            ' Always empty; errors are only reported per property through the indexer.
            Return ""
        End Get
    End Property
#End Region


#Region "NutzungsNummer/NutzungsTyp"
    ''' <summary>
    ''' Both views wrap the full master lists; FiltereListen narrows them to the culture's catalogue
    ''' group.
    ''' </summary>
    Public Property NutzNummernView As New ListCollectionView(DModell.Stammdaten.NutzungsNr.GetList)
    Public Property NutzTypenView As New ListCollectionView(DModell.Stammdaten.NutzungsTyp.GetList)
    Dim NummerFilter As New NutzNummernFilter
    Dim TypFilter As New NutzTypFilter

    Private Sub FiltereListen()
        NutzNummernView.Filter = New Predicate(Of Object)(AddressOf NummerFilter.Filter)
        NutzTypenView.Filter = New Predicate(Of Object)(AddressOf TypFilter.Filter)
    End Sub

    Public Class NutzNummernFilter
        Public Gruppe As Integer

        ''' <summary>
        ''' Accepts only NutzungsNr items whose Katalog equals Gruppe; items of any other type are
        ''' rejected.
        ''' </summary>
        Public Function Filter(item As Object) As Boolean
            Dim K = TryCast(item, Stammdaten.NutzungsNummern.NutzungsNr)
            Return K IsNot Nothing AndAlso K.Katalog = Gruppe
        End Function
    End Class

    Public Class NutzTypFilter
        Public Gruppe As Integer

        Public Function Filter(item As Object) As Boolean
            ' Same rule as the number filter, applied to NutzungsTyp items.
            Dim K = TryCast(item, Stammdaten.NutzungsTypen.NutzungsTyp)
            Return K IsNot Nothing AndAlso K.Katalog = Gruppe
        End Function
    End Class
#End Region

End Class
