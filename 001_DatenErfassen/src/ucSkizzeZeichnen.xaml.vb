' Forwards the Clear and Save button clicks to OnSkizzenpunkteClear and OnSkizzenSpeichern on the
' VmAutoDoku view model that is expected as the DataContext.
Imports System.Windows

Public Class ucSkizzeZeichnen

    Private Sub btClear_Click(sender As Object, e As RoutedEventArgs) Handles btClear.Click
        Dim vm As DatenErfassen.VmAutoDoku = TryCast(Me.DataContext, DatenErfassen.VmAutoDoku)
        vm.OnSkizzenpunkteClear()
    End Sub

    Private Sub btSave_Click(sender As Object, e As RoutedEventArgs) Handles btSave.Click
        Dim vm As DatenErfassen.VmAutoDoku = TryCast(Me.DataContext, DatenErfassen.VmAutoDoku)
        vm.OnSkizzenSpeichern()
    End Sub

End Class
