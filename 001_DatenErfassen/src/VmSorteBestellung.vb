' Edits one seed order line in a WPF form. The bound BeDetail holds the chosen variety, price,
' quantity and share, while the view model keeps the entered seed amount on its own and derives
' the stored quantities and the planted area from it. Changing the variety, the amount or HaBezug
' reruns FlächeRechnen and then Mengerechnen, in that order, because the quantity split divides by
' the area just computed. IDataErrorInfo checks set per-field flags that DatenOK combines, and
' each check asks the parent vmBE to re-evaluate. The variety list is narrowed by a nested filter
' built from the current culture group.
Imports System.ComponentModel
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.Buchen
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Betriebsmittel.Sorten
Imports Datenmodel.GrundDaten
Imports Datenmodel.Stammdaten

Public Class VmSorteBestellung
    Inherits ViewModelMaster
    Implements IDataErrorInfo
    Private Parent As vmBE
    Public Property Daten As BeDetail
    Public Property SortenView As ListCollectionView = New ListCollectionView(DModell.Betriebsmittel.Saatgut.SortenListe.DataCollection)
    ''' <summary>
    ''' The amount as entered. The Menge setter writes it here, and Mengerechnen turns it into
    ''' Daten.Menge and Daten.GesamtMenge.
    ''' </summary>
    Private _SaatgutAufwand As Double 'für Flächenkoms
    Friend ExternEintrag As Boolean
    Public Property Sorte As Sorte
        Get
            Return Daten.Mittel
        End Get
        Set(value As Sorte)
            Daten.Mittel = value
            ' A null variety leaves the previous price in place.
            If Not value Is Nothing Then Me.SaatgutPreis = value.Preis
            OnPropertyChanged("SaatgutPreis")
            OnPropertyChanged("Sorte")
            FlächeRechnen()
            Me.Mengerechnen()
        End Set
    End Property
    Public Property Menge As Double?
        Get
            ' Reads back the entered amount. With HaBezug set it sits in Daten.Menge, otherwise in
            ' Daten.GesamtMenge.
            If Me.HaBezug Then
                Return Daten.Menge
            Else
                Return Daten.GesamtMenge
            End If
        End Get
        Set(value As Double?)
            Me._SaatgutAufwand = If(value, 0)
            FlächeRechnen()
            Me.Mengerechnen()
        End Set
    End Property
    ''' <summary>
    ''' Divides by this model's area, else by the passed area, else by 1. Without HaBezug, an amount
    ''' of 500 on area 2 stores Menge 250 and GesamtMenge 500. With HaBezug the amount goes to Menge
    ''' unchanged and GesamtMenge is cleared. Nothing is written while no variety is set.
    ''' </summary>
    Friend Sub Mengerechnen(Optional Flaeche As Double = 0)
        Dim F As Double = If(Me.Fläche <> 0, Me.Fläche, If(Flaeche <> 0, Flaeche, 1))
        If Me.Daten.Mittel Is Nothing Then Exit Sub
        If Me.HaBezug Then
            Me.Daten.Menge = Me._SaatgutAufwand
            Me.Daten.GesamtMenge = Nothing
        Else
            Me.Daten.Menge = Math.Round(Me._SaatgutAufwand / F, 0)
            Me.Daten.GesamtMenge = Me._SaatgutAufwand
        End If
    End Sub
    Private _Fläche As Double

    Public Property Fläche As Double
        Get
            Return _Fläche
        End Get
        Set(value As Double)
            _Fläche = value
            ' While ExternEintrag is set the parent is not notified, so an area written from
            ' outside is not reported back.
            If Me.ExternEintrag = False Then Parent.OnFlächeMelden(True)
            OnPropertyChanged("Fläche")
        End Set
    End Property
    Private _HaBezug As Boolean = False
    Public Property HaBezug As Boolean
        Get
            Return _HaBezug
        End Get
        Set(value As Boolean)
            _HaBezug = value
            FlächeRechnen()
            Me.Mengerechnen()
        End Set
    End Property
    Friend ExternerEintrag As Boolean
    Private Sub FlächeRechnen()
        If Not Sorte?.KulturGruppe Is Nothing Then
            ' Uses the first culture of the variety's group. Without a variety group only the
            ' notification below runs.
            Dim Kul = DModell.Grunddaten.Kulturen.KulturListe.DataCollection.Where(Function(K) K.Kulturgruppe Is Sorte.KulturGruppe).FirstOrDefault
            If Not Kul Is Nothing Then
                ' The area is derived and locked only for plant-counted dosing without HaBezug and
                ' with both spacings known; otherwise the user enters it.
                If Kul.DosierEH.EHTyp = Einheiten.Einheit.EinheitTyp.Pflanzen AndAlso _HaBezug = False AndAlso Not Kul.Pflanzabstand Is Nothing AndAlso Not Kul.Reihenabstand Is Nothing Then
                    FlaecheEditable = False
                    ' Spacings of 0.5 and 0.5 give FK = 10000*(1/0.5/0.5) = 40000, and a
                    ' Leerflaeche of 10 lowers it to 36000. An amount of 36000 with factor 1000
                    ' then yields 36000*1000/36000/10000 = 0.1.
                    Dim FK As Double = 10000 * (1 / Kul.Pflanzabstand / Kul.Reihenabstand)
                    If Not Kul.Leerflaeche Is Nothing Then
                        FK = FK * ((100 - Kul.Leerflaeche) / 100)
                    End If
                    Me.Fläche = Math.Round(_SaatgutAufwand * Sorte.DosierEH.Faktor / FK / 10000, 4)
                Else
                    FlaecheEditable = True
                End If
            Else
                FlaecheEditable = True
            End If
        End If
        OnPropertyChanged("FlaecheEditable")
    End Sub
    Public Property Anteil As Double
        Get
            ' Stored as a fraction and shown as a whole percentage, so 0.254 reads as 25 and
            ' entering 25 stores 0.25.
            Return Math.Round(Me.Daten.Anteil * 100, 0)
        End Get
        Set(value As Double)
            Me.Daten.Anteil = value / 100
            OnPropertyChanged("Anteil")
        End Set
    End Property
    Private _FlaecheEditable As Boolean = True
    Public Property FlaecheEditable As Boolean
        Get
            Return Me._FlaecheEditable
        End Get
        Set(value As Boolean)
            Me._FlaecheEditable = value
            OnPropertyChanged("FlaecheEditable")
        End Set
    End Property

    ''' <summary>
    ''' Set only by the indexer below; each flag stays False until its column has been checked once.
    ''' </summary>
    Dim bSorte, bMenge, bPreis, bFläche As Boolean
    Public ReadOnly Property DatenOK As Boolean
        Get
            ' And evaluates all four flags, and any False makes the line invalid.
            Return bMenge And bSorte And bFläche And bPreis
        End Get
    End Property

    Public Property SaatgutPreis As Double?
        Get
            Return Daten.Preis
        End Get
        Set(value As Double?)
            Daten.Preis = value
        End Set
    End Property

    Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
        Get
            Dim Rt As String = ""
            Select Case columnName
                Case "Sorte"
                    bSorte = Prüfen.ObjektCheck(Sorte, Rt)
                Case "Menge"
                    bMenge = Prüfen.WertCheck(Me.Menge, Rt, 0, True, False, Nothing, Nothing)
                Case "SaatgutPreis"
                    ' When costs are not recorded, the price counts as valid without a check.
                    bPreis = If(DModell.AktuelleSettings.KostenErfassen, Prüfen.WertCheck(Me.SaatgutPreis, Rt, 0, True, False, Nothing, Nothing), True)
                Case "Fläche"
                    bFläche = Prüfen.WertCheck(Me.Fläche, Rt, 0, True, False, Nothing, Nothing)
            End Select
            ' Every column check makes the parent re-evaluate its overall state.
            Parent.DatenPruefen()
            Return Rt
        End Get
    End Property
    Public ReadOnly Property [Error] As String Implements IDataErrorInfo.[Error]
        Get
            Return ""
        End Get
    End Property

    Private Sub FiltereSorten()
        SortenView.Filter = AddressOf SortenFilt.Filter
    End Sub
    Private SortenFilt As New SortenFilter

    ''' <summary>
    ''' Decides which varieties the list shows: visible ones from the chosen culture group and its
    ''' dependent groups, plus the variety already stored on the line.
    ''' </summary>
    Private Class SortenFilter
        Dim DM As Datenmodel.Daten = Datenmodel.Daten.Instance
        Public KGL As New List(Of KulturGruppen.KulturGruppe)
        Public Property _RefSorte As Sorte
        Public Property RefSorte As Sorte
            Get
                Return _RefSorte
            End Get
            Set
                _RefSorte = Value
                If Not _RefSorte Is Nothing Then
                    KulturEintragen(_RefSorte.KulturGruppe)
                End If
            End Set
        End Property
        ''' <summary>
        ''' Rebuilds the list from the given group plus the groups of each culture whose
        ''' ParentKultur belongs to that group, with no duplicates. A null group keeps the previous
        ''' list.
        ''' </summary>
        Public Sub KulturEintragen(KG As KulturGruppen.KulturGruppe)
            If KG Is Nothing Then Exit Sub
            KGL.Clear()
            If Not KG Is Nothing Then
                KGL.Add(KG)
                For Each Kul In DM.Grunddaten.Kulturen.KulturListe.DataCollection.Where(Function(K) K.Kulturgruppe Is KG)
                    For Each PKul In DM.Grunddaten.Kulturen.KulturListe.DataCollection.Where(Function(PK) PK.ParentKultur Is Kul)
                        If Not KGL.Contains(PKul.Kulturgruppe) Then
                            KGL.Add(PKul.Kulturgruppe)
                        End If
                    Next
                Next
            End If
        End Sub
        Public Function Filter(item As Object) As Boolean
            Dim S = TryCast(item, Sorte)
            If Not S Is Nothing AndAlso S.Anzeigen AndAlso KGL.Contains(S.KulturGruppe) Then
                Return True
            ElseIf S Is RefSorte Then
                Return True
            End If
            Return Nothing
        End Function

    End Class

    Private _KGruppe As KulturGruppen.KulturGruppe
    Public Sub New(p As vmBE, D As BeDetail)
        Parent = p
        Me.Daten = D
        ' An existing record without GesamtMenge counts as HaBezug. The field is set directly, so
        ' no recalculation runs during construction.
        If Daten.GesamtMenge Is Nothing AndAlso Not D.Id Is Nothing Then Me._HaBezug = True
        Me.SortenFilt.RefSorte = D.Mittel
        ' Restores the entered amount from whichever field Mengerechnen filled.
        If Me.Daten.GesamtMenge Is Nothing Then
            Me._SaatgutAufwand = Me.Daten.Menge
        Else
            Me._SaatgutAufwand = Me.Daten.GesamtMenge
        End If
    End Sub

    ''' <summary>
    ''' Assigning the filter refreshes the view. The area is then recomputed for the new group.
    ''' </summary>
    Public Sub OnKGruppe(KGruppe As KulturGruppen.KulturGruppe)
        Me._KGruppe = KGruppe
        Me.SortenFilt.KulturEintragen(Me._KGruppe)
        FiltereSorten()
        Me.SortenView.SortDescriptions.Clear()
        Me.SortenView.SortDescriptions.Add(New ComponentModel.SortDescription("Name", System.ComponentModel.ListSortDirection.Ascending))
        FlächeRechnen()
    End Sub
    Public Property KGruppe As KulturGruppen.KulturGruppe
        Get
            Return Me._KGruppe
        End Get
        Set
            Me._KGruppe = Value
            OnKGruppe(Value)
        End Set
    End Property
    ''' <summary>
    ''' Closes the geo selection of the parent's new record while the management view for the order
    ''' area opens, and reopens it afterwards if it had been open.
    ''' </summary>
    Public Sub OnSorten()
        Dim GeoWahlOffen As Boolean
        If Not Parent.Parent.NeuerSatz Is Nothing Then
            GeoWahlOffen = Parent.Parent.NeuerSatz.IsOpenGeoselet
            Parent.Parent.NeuerSatz.IsOpenGeoselet = False
        End If
        Me.Parent.OnDatenVerwalten(BuchungsBereich.Bestellung)
        If GeoWahlOffen Then Parent.Parent.NeuerSatz.IsOpenGeoselet = GeoWahlOffen
    End Sub
End Class
