Imports System.Windows

''' <summary>
''' Picks the terminal a task is written for from the farm's terminals that are not deleted.
''' </summary>
Public Class TerminalWahl
    ''' <summary>The chosen terminal, or Nothing when the dialog is cancelled.</summary>
    Public Function GeräteWahl() As Datenmodel.GrundDaten.Terminals.Terminal
        lstTerminals.ItemsSource = Datenmodel.Daten.Instance.Grunddaten.Terminal.TerminalListe.Values.Where(Function(T) Not T.geloescht).OrderBy(Function(T) T.Name).ToList
        If ShowDialog() = True Then Return TryCast(lstTerminals.SelectedItem, Datenmodel.GrundDaten.Terminals.Terminal)
        Return Nothing
    End Function

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        DialogResult = lstTerminals.SelectedItem IsNot Nothing
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        DialogResult = False
    End Sub
End Class
