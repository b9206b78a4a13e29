''' <summary>
''' The close button ends this dialog with DialogResult False.
''' </summary>
Public Class fwpLeerContainer


    Private Sub btClose_Click(sender As Object, e As RoutedEventArgs) Handles btClose.Click
        DialogResult = False
    End Sub
End Class
