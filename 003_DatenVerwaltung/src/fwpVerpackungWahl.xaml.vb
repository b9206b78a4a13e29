' Code-behind for a dialog: OK and Cancel set DialogResult, which closes a modally shown window
' and returns the user's answer.
Imports System.Windows

Public Class fwpVerpackungWahl

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Me.DialogResult = True
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Me.DialogResult = False
    End Sub

    Private Sub btEdit_Click(sender As Object, e As RoutedEventArgs) Handles btEdit.Click
        ' Editing is delegated to the parent of the bound VMKultur rather than handled by this
        ' window.
        Dim vm As Kultur.VMKultur = TryCast(Me.DataContext, Kultur.VMKultur)
        vm.Parent.OnEditVerpackungen()
    End Sub
End Class
