' Groups several crops under one label and short code, sums their areas for display and colours
' the group by its code. The totals do not follow changes in Kulturen or in the crops on their
' own. A caller must call Aufbereiten so bound views re-read Fläche, Anzahl and FlächeWeitere.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Media
Imports Datenmodel.GrundDaten

Namespace Anbauplan
Public Class VMAnbauKulturGruppe
    Implements INotifyPropertyChanged

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    Private Sub OnPropertyChanged(value As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(value))
    End Sub


    Public ReadOnly Property Fläche
        Get
            ' Counts only first-use area: a crop with 10 total and 3 in second use adds 7.
            Return Kulturen.Sum(Function(K) K.UmfangGesamt - K.UmfangZweit)
        End Get
    End Property

    Public ReadOnly Property FlächeWeitere
        Get
            ' Second-use area, so Fläche plus FlächeWeitere equals the crops' summed UmfangGesamt.
            Return Kulturen.Sum(Function(K) K.UmfangZweit)
        End Get
    End Property

    Public ReadOnly Property Anzahl
        Get
            Return Kulturen.Count
        End Get
    End Property
    Public Property Gruppe As String
    Public Property Kürzel As String
    Public Property Kulturen As New ObservableCollection(Of VMAnbauKultur)
    Public Sub Aufbereiten()
        OnPropertyChanged("Fläche")
        OnPropertyChanged("Anzahl")
        OnPropertyChanged("FlächeWeitere")
    End Sub
    Public ReadOnly Property Background As Brush
        Get
            ' Any code not listed, including an unset Kürzel, falls to LightGray.
            Select Case Kürzel
                Case "A"
                    Return Brushes.Goldenrod
                Case "G"
                    Return Brushes.LightSeaGreen
                Case "O"
                    Return Brushes.LightSalmon
                Case "F"
                    Return Brushes.LightGreen
                Case "S"
                    Return Brushes.LightSteelBlue
                Case "H"
                    Return Brushes.LightPink
                Case Else
                    Return Brushes.LightGray
            End Select
        End Get
    End Property
End Class
End Namespace
