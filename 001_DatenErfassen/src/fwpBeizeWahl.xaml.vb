' Dialog code-behind: OK and Cancel set DialogResult, which closes the dialog and returns True or
' False to ShowDialog.
Imports System.Windows.Controls

Public Class fwpBeizeWahl
    Private Sub btOK_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btOK.Click
        DialogResult = True
    End Sub

    Private Sub btCancel_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btCancel.Click
        DialogResult = False
    End Sub
End Class
