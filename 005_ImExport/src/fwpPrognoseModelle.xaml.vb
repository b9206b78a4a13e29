Imports System.Windows
''' <summary>
''' So schaut nur das Formular aus
''' </summary>
Public Class fwpPrognoseModelle

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        ' Setting DialogResult closes the window and becomes the result of ShowDialog.
        DialogResult = True
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        DialogResult = False
    End Sub
End Class
