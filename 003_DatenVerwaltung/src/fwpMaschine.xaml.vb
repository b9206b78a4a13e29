' Closes the dialog with DialogResult True or False, and a third button starts cost entry on the
' bound view model.
Imports System.Windows

Class fwpMaschine

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        DialogResult = True
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        DialogResult = False
    End Sub

    Private Sub btKosten_Click(sender As Object, e As RoutedEventArgs) Handles btKosten.Click
        ' DataContext must be a VMMaschine here, or the cast or the call throws.
        CType(DataContext, MaschinenVerwaltung.VMMaschine).Kosteneintragen()
    End Sub
End Class
