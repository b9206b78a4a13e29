Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class ucWirtschaftsduenger
    ''' <summary>
    ''' Runs on ApplicationCommands.Open. The command parameter is the item's Id, and False marks it as
    ''' an existing entry.
    ''' </summary>
    Private Sub OnItemEdit(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Dim Daten As Betriebsmittel.WirtschaftsdüngerVW = TryCast(DataContext, Betriebsmittel.WirtschaftsdüngerVW)
        Daten.OnItemEdit(e.Parameter, False)
    End Sub
    Private Sub OnItemDelete(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Dim Daten As Betriebsmittel.WirtschaftsdüngerVW = TryCast(DataContext, Betriebsmittel.WirtschaftsdüngerVW)
        Daten.OnMittelDelete()
    End Sub
End Class
