' OK and Cancel set DialogResult, which closes the dialog and decides whether the zone changes are
' saved.
Imports System.Windows

Public Class fwpZonenerfassung
  Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
    DialogResult = False
  End Sub

  Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
    DialogResult = True
  End Sub
End Class
