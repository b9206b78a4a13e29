' Setting DialogResult closes the modal dialog and reports True for OK and False for Cancel to the
' code that opened it.
Imports System.Windows

Public Class fwpKontrollDetail


    'code-behind 
    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        DialogResult = True
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        DialogResult = False
    End Sub
End Class
