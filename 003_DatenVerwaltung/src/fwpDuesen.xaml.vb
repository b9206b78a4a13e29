' Closes the dialog through DialogResult: True from the OK button, False from Cancel.
Imports System.Windows

Class fwpDuesen

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        DialogResult = True
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        DialogResult = False
    End Sub
End Class
