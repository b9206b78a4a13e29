' Code-behind for a WPF dialog window: OK and Cancel set DialogResult to True or False, which
' closes a window opened with ShowDialog and returns that value.
Imports System.Windows
Imports System.Windows.Controls
Public Class fwpZwischenfrucht

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        DialogResult = True
    End Sub


    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        DialogResult = False
    End Sub
End Class
