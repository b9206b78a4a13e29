' Drives a three-level selection of ValnoniaKultur entries: choosing a Bereich (OberGruppe) fills
' the Gruppe choices, choosing a Gruppe fills the Kultur-name choices, and each choice narrows
' KulturView through one shared ValnoniaKFilter. Inital fills the Bereich list and can preselect a
' path from an existing entry, and only after it runs do selection changes reach the filter. The
' chosen entry is passed up to the owning object through Parent.
Imports System.Collections.ObjectModel
Imports System.Windows.Data
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stammdaten.BolpapKulturen

Namespace Valnonia
Public Class VmValnoniaKultur
    Inherits ViewModelMaster
    ''' <summary>
    ''' Late-bound owner given to the constructor; it receives the chosen Kultur.
    ''' </summary>
    Dim Parent
    Public Sub New(p)
        Parent = p
    End Sub
#Region "Listen"
    ''' <summary>
    ''' A plain List, so the UI is not told of changes; Inital fills it.
    ''' </summary>
    Public Property BereichListe As New List(Of String)
    Public Property GruppenListe As New ObservableCollection(Of String)
    Public Property KulturGruppenListe As New ObservableCollection(Of String)
    ' Held as Object so the class loads where WPF is missing; made on first use, with the filter
    ' applied so far.
    Private _KulturView As Object
    ''' <summary>
    ''' Set once a filter has been applied, so a view made later starts filtered.
    ''' </summary>
    Private Gefiltert As Boolean
    Public Property KulturView As ListCollectionView
        Get
            If _KulturView Is Nothing Then
                Dim View As New ListCollectionView(DModell.Stammdaten.ValnoniaKultur.GetList)
                If Gefiltert Then View.Filter = AddressOf BFilter.Filter
                _KulturView = View
            End If
            Return _KulturView
        End Get
        Set(value As ListCollectionView)
            _KulturView = value
        End Set
    End Property
#End Region
#Region "Filter"
    ''' <summary>
    ''' Turning RA on or off always switches the filter to Kultur mode, using the current
    ''' KulturGruppe as the value.
    ''' </summary>
    Public Property RA As Boolean
        Get
            Return _RA
        End Get
        Set(value As Boolean)
            _RA = value
            BFilter.RA = value
            FilterAnwenden(ValnoniaFilterModus.Kultur, KulturGruppe)
        End Set
    End Property
#End Region
#Region "Properties"
    Public Property Bereich As String
        Get
            Return _Bereich
        End Get
        Set(value As String)
            _Bereich = value
            GruppenListe.Clear()
            ' Order By before Group By yields each Gruppe of the chosen Bereich once, in sorted
            ' order, for the next selection level.
            Dim Result = From B As ValnoniaKultur In DModell.Stammdaten.ValnoniaKultur.GetList Where B.OberGruppe = _Bereich Order By B.Gruppe Group By Gruppe = B.Gruppe Into BListe = Group
            For Each D In Result
                GruppenListe.Add(D.Gruppe)
            Next
            FilterAnwenden(ValnoniaFilterModus.Bereich, value)
        End Set
    End Property
    Public Property Gruppe As String
        Get
            Return _Gruppe
        End Get
        Set(value As String)
            _Gruppe = value
            KulturGruppenListe.Clear()
            ' Same pattern one level down: each distinct Kultur name within the chosen Gruppe,
            ' sorted.
            Dim result = From B As ValnoniaKultur In DModell.Stammdaten.ValnoniaKultur.GetList Where B.Gruppe = _Gruppe Order By B.Kultur Group By Kultur = B.Kultur Into BListe = Group
            For Each r In result
                KulturGruppenListe.Add(r.Kultur)
            Next
            FilterAnwenden(ValnoniaFilterModus.Gruppe, value)
        End Set
    End Property
    Public Property KulturGruppe As String
        Get
            Return _KulturGruppe
        End Get
        Set(value As String)
            _KulturGruppe = value
            FilterAnwenden(ValnoniaFilterModus.Kultur, value)
        End Set
    End Property

    Private _RA As Boolean
    Private _Bereich As String
    Private _Gruppe As String
    Private _KulturGruppe As String
    Private _Kultur As ValnoniaKultur
    ''' <summary>
    ''' Stays False until Inital, so the setters it calls fill the lists without touching the
    ''' filter.
    ''' </summary>
    Private Eingerichtet As Boolean
    Public Property Kultur As ValnoniaKultur
        Get
            Return _Kultur
        End Get
        Set(value As ValnoniaKultur)
            _Kultur = value
            ' Parent is late-bound, so it must expose a settable ValnoniaKultur at run time.
            Parent.ValnoniaKultur = value
        End Set
    End Property
    Dim BFilter As New ValnoniaKFilter()
#End Region

    ''' <summary>
    ''' Fills BereichListe with each distinct OberGruppe, sorted, then walks the setters top-down so
    ''' every dependent list is filled in order.
    ''' </summary>
    Public Sub Inital(value As Datenmodel.Stammdaten.BolpapKulturen.ValnoniaKultur)
        Dim Result = From B As ValnoniaKultur In DModell.Stammdaten.ValnoniaKultur.GetList() Order By B.OberGruppe Group By OberGruppe = B.OberGruppe Into BListe = Group
        For Each D In Result
            BereichListe.Add(D.OberGruppe)
        Next
        If value IsNot Nothing Then
            Bereich = value.OberGruppe
            Gruppe = value.Gruppe
            ' Set here, after Bereich and Gruppe but before KulturGruppe, so the initial filter is
            ' Kultur mode only. For an entry with OberGruppe A, Gruppe B and Kultur C, the view
            ' keeps only items named C.
            Eingerichtet = True
            KulturGruppe = value.Kultur
            Kultur = value
        End If
        Eingerichtet = True
    End Sub

    ''' <summary>
    ''' Does nothing before Inital has finished, so the changed selection stays in the fields and
    ''' only the lists are refilled.
    ''' </summary>
    Private Sub FilterAnwenden(Bereich As ValnoniaFilterModus, Wert As String)
        If Eingerichtet Then
            BFilter.Modus = Bereich
            BFilter.Wert = Wert
            ' Assigning Filter makes the view re-evaluate all items, so this is what applies the
            ' changed Modus and Wert. A view not made yet takes the filter when it is made.
            Gefiltert = True
            If _KulturView IsNot Nothing Then _KulturView.Filter = New Predicate(Of Object)(AddressOf BFilter.Filter)
        End If
    End Sub
    ''' <summary>
    ''' Predicate for the view, matching each item against Wert in the field chosen by Modus. Items
    ''' that are not ValnoniaKultur are dropped.
    ''' </summary>
    Public Class ValnoniaKFilter
        Public Modus As ValnoniaFilterModus
        Public Wert As String
        Public RA As Boolean
        Public Function Filter(item As Object) As Boolean
            Dim BK = TryCast(item, ValnoniaKultur)
            If BK IsNot Nothing Then
                If Modus = ValnoniaFilterModus.Bereich Then
                    Return BK.OberGruppe = Wert
                ElseIf Modus = ValnoniaFilterModus.Gruppe Then
                    Return BK.Gruppe = Wert
                Else
                    ' With RA set, a Kultur-name match also needs the item's RA flag; otherwise it
                    ' needs Nmin or PKMg.
                    If RA Then
                        Return BK.Kultur = Wert AndAlso BK.RA = True
                    End If
                    Return BK.Kultur = Wert AndAlso (BK.Nmin = True OrElse BK.PKMg = True)
                End If
            End If
            Return False
        End Function

    End Class
    ''' <summary>
    ''' Picks which field of an item the filter compares with Wert.
    ''' </summary>
    Public Enum ValnoniaFilterModus
        Bereich
        Gruppe
        Kultur
    End Enum
End Class
End Namespace
