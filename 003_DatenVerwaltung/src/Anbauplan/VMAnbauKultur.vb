' Holds one crop of the cultivation plan together with its fields, and derives area and count
' totals from them for binding. Every add, remove or replace in the field collection re-raises
' change notices for all derived properties and the FlächenGeändert event, so listeners recompute.
' Edits inside a field's data raise nothing on their own. SchlagView shares the same collection
' for sorted display.
Imports Datenmodel.GrundDaten
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Data

Namespace Anbauplan
Public Class VMAnbauKultur
    Implements INotifyPropertyChanged
    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    Private Sub OnPropertyChanged(value As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(value))
    End Sub

    Public Event FlächenGeändert()
    Public Sub OnFlächeverändert()
        RaiseEvent FlächenGeändert()
    End Sub

    Public Property Kultur As Kulturen.Kultur
    Public ReadOnly Property UmfangGesamt As Double
        Get
            ' Total area over every field regardless of NutzNummer; zero when the collection is
            ' empty.
            Return Schläge.Sum(Function(Schlag) Schlag.Daten.Flaeche)
        End Get
    End Property

    Public ReadOnly Property ZweiteVisible As Visibility
        Get
            ' AnzahlZweit counts fields with NutzNummer above 1, so the second-use section is
            ' collapsed when there are none.
            If AnzahlZweit = 0 Then Return Visibility.Collapsed
            Return Visibility.Visible
        End Get
    End Property
    Public ReadOnly Property UmfangErst As Double
        Get
            Return Schläge.Where(Function(Schlag) Schlag.Daten.NutzNummer = 0).Sum(Function(Schlag) Schlag.Daten.Flaeche)
        End Get
    End Property
    Public ReadOnly Property UmfangZweit As Double
        Get
            Return Schläge.Where(Function(Schlag) Schlag.Daten.NutzNummer > 1).Sum(Function(Schlag) Schlag.Daten.Flaeche)
        End Get
    End Property

    Public ReadOnly Property AnzahlGesamt As Integer
        Get
            Return Schläge.Count

        End Get
    End Property
    Public ReadOnly Property AnzahlZweit As String
        Get
            Return (Schläge.Where(Function(s) s.Daten.NutzNummer > 1).Count)
        End Get
    End Property

    ''' <summary>
    ''' WithEvents lets SL_CollectionChanged handle this collection's changes; the getter below
    ''' hands out this same instance.
    ''' </summary>
    Private WithEvents SL As New ObservableCollection(Of VMAnbauSchlag)
    Public ReadOnly Property Schläge As ObservableCollection(Of VMAnbauSchlag)
        Get
            Return SL
        End Get

    End Property

    Private _SView As ListCollectionView
    Public ReadOnly Property SchlagView As ListCollectionView
        Get
            ' Created once on first access and reused, so sort descriptions set by Sortieren
            ' persist.
            If _SView Is Nothing Then
                _SView = New ListCollectionView(Schläge)
            End If
            Return _SView
        End Get
    End Property

    Public ReadOnly Property MehrAlsEins As Boolean
        Get
            Return AnzahlGesamt > 1
        End Get
    End Property

    Public Sub Sortieren(Spalte As String)
        ' Clearing first leaves exactly one ascending sort key, the given property name.
        SchlagView.SortDescriptions.Clear()
        SchlagView.SortDescriptions.Add(New SortDescription(Spalte, ListSortDirection.Ascending))
    End Sub

    Private Sub SL_CollectionChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs) Handles SL.CollectionChanged
        OnPropertyChanged("UmfangErst")
        OnPropertyChanged("UmfangZweit")
        OnPropertyChanged("UmfangGesamt")
        OnPropertyChanged("AnzahlZweit")
        OnPropertyChanged("AnzahlGesamt")
        OnPropertyChanged("ZweiteVisible")
        OnPropertyChanged("MehrAlsEins")
        RaiseEvent FlächenGeändert()
    End Sub
End Class
End Namespace
