' Code-behind for a WPF dialog: OK and Cancel set DialogResult, which closes a modally shown
' window and reports the choice. Reset is passed to the bound vmBuStufen.
Imports System.Windows
Imports DatenVerwaltung.Boden

Public Class fwpBUStufen

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Me.DialogResult = False
    End Sub

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Me.DialogResult = True
    End Sub

    Private Sub btReset_Click(sender As Object, e As RoutedEventArgs) Handles btReset.Click
        ' The window expects a vmBuStufen as its DataContext, and the reset state lives there
        ' rather than in the window.
        Dim vm As vmBuStufen = TryCast(Me.DataContext, vmBuStufen)
        vm.OnBUStufenReset()
    End Sub
End Class
