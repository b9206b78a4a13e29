' OK and Cancel set DialogResult, which closes the window and becomes the return value of
' ShowDialog.
Imports System.Windows

Public Class fwpArbeitsgang
  Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
    DialogResult = False
  End Sub

  Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
    DialogResult = True
  End Sub
End Class
