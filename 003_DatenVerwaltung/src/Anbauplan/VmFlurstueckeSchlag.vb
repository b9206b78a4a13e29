' View model for one Flurstück that compares its NutzFlaeche with the summed Flaeche of its
' visible Schlag assignments, using Anzeigen as the visibility flag. ZuordnungsView shows the same
' list filtered to visible items. Belegung, FreiFläche, ZeigeSchläge and BelegungsFarbe are all
' computed on each read and raise no notifications themselves. After assignments change, call
' Refresh so bindings re-read them.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Media

Namespace Anbauplan
Public Class vmFlurstueckeSchlag
    Implements INotifyPropertyChanged

#Region " INotifyPropertyChanged Implementation "
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Private Sub OnPropertyChanged(value As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(value))
    End Sub
#End Region

    Public Property Flurstück As DatenModel.GrundDaten.Flurstuecke.Flurstueck
    Public Property ZuordnungsListe As New System.Collections.ObjectModel.ObservableCollection(Of DatenModel.GrundDaten.SchlagFlurstueckeZuOrdnungen.SchlagFlurstueckZuordnung)
    ''' <summary>
    ''' The view is built once over the collection held at construction, so assigning a new list to
    ''' ZuordnungsListe does not change what this view shows.
    ''' </summary>
    Public Property ZuordnungsView As New ListCollectionView(ZuordnungsListe)

    ''' <summary>
    ''' Accepts only SchlagFlurstueckZuordnung items whose Anzeigen is set. Any other object is
    ''' hidden.
    ''' </summary>
    Private Class ZuordnungenFilter
        Public Function Filter(item As Object) As Boolean
            Dim Z = TryCast(item, DatenModel.GrundDaten.SchlagFlurstueckeZuOrdnungen.SchlagFlurstueckZuordnung)
            If Z Is Nothing Then Return False
            Return Z.Anzeigen
        End Function
    End Class

    Public Sub New()
        Dim F As New ZuordnungenFilter
        ZuordnungsView.Filter = AddressOf F.Filter
    End Sub
    Public ReadOnly Property Belegung() As Double
        Get
            ' Only visible assignments count. An empty list gives 0.
            Return (From FS In ZuordnungsListe Where FS.Anzeigen Select FS.Flaeche).Sum
        End Get
    End Property
    Public Property Aktiv As Boolean
    Public ReadOnly Property ZeigeSchläge As Boolean
        Get

            ' Both sides are rounded to two decimals first, so 1.004 assigned against 1.0049
            ' usable compares 1.00 with 1.00 and gives False.
            Return Math.Round(Flurstück.NutzFlaeche, 2) < Math.Round((From FS In ZuordnungsListe Where FS.Anzeigen Select FS.Flaeche).Sum, 2)

        End Get
    End Property
    Public ReadOnly Property FreiFläche As Double
        Get
            ' Goes negative when visible assignments exceed the usable area. Reading it with
            ' Flurstück unset throws.
            Return Flurstück.NutzFlaeche - (From FS In ZuordnungsListe Where FS.Anzeigen Select FS.Flaeche).Sum
        End Get
    End Property
    Public ReadOnly Property BelegteFläche As Double
        Get
            ' Works out to the visible assignment sum, since NutzFlaeche cancels out.
            Return Flurstück.NutzFlaeche - Me.FreiFläche
        End Get
    End Property
    Public Property ReferenzSchlag As DatenModel.GrundDaten.Schlaege.Schlag
    Public ReadOnly Property FreiIncusiveReferenz As Double?
        Get
            ' A missing ReferenzSchlag makes the nullable sum Nothing rather than throwing. The
            ' Catch turns other failures, such as an unset Flurstück, into Nothing.
            Try
                Return Me.FreiFläche + Me.ReferenzSchlagFlaeche
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property
    Public ReadOnly Property ReferenzSchlagFlaeche As Double?
        Get
            If ReferenzSchlag IsNot Nothing Then
                ' Counts only the reference Schlag's visible assignments to this same Flurstück,
                ' matched by Id. For example, 0.5 free plus 1.2 here gives 1.7 in
                ' FreiIncusiveReferenz.
                Return (From F In ReferenzSchlag.FlurstueckZuordnungen Where ((F.Flurstueck IsNot Nothing AndAlso F.Flurstueck.Id = Flurstück.Id) AndAlso F.Anzeigen) Select F.Flaeche).Sum
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Raises change notifications for the computed values and for each assigned Schlag's Flaeche.
    ''' A null Schlag in the list makes the loop throw.
    ''' </summary>
    Public Sub Refresh()
        OnPropertyChanged("Belegung")
        OnPropertyChanged("BelegungsFarbe")
        OnPropertyChanged("ZeigeSchläge")
        OnPropertyChanged("FreiFläche")
        For Each Z In Me.ZuordnungsListe
            Z.Schlag.OnPropertyChanged("Flaeche")
        Next

    End Sub

    ''' <summary>
    ''' White when there are no assignments at all, including when all are hidden. Otherwise the
    ''' two-decimal sums decide: green when equal, yellow when under-assigned, salmon when over.
    ''' </summary>
    Public ReadOnly Property BelegungsFarbe As Media.SolidColorBrush
        Get
            If ZuordnungsListe.Count = 0 Then
                Return New SolidColorBrush(Colors.White)
            End If

            If Math.Round(Flurstück.NutzFlaeche, 2) = Math.Round((From FS In ZuordnungsListe Where FS.Anzeigen Select FS.Flaeche).Sum, 2) Then
                Return New SolidColorBrush(Colors.LightGreen)
            End If
            If Math.Round(Flurstück.NutzFlaeche, 2) > Math.Round((From FS In ZuordnungsListe Where FS.Anzeigen Select FS.Flaeche).Sum, 2) Then
                Return New SolidColorBrush(Colors.LightGoldenrodYellow)
            End If
            Return New SolidColorBrush(Colors.LightSalmon)
        End Get
    End Property
End Class
End Namespace
