' Code-behind that forwards the new-handwork button click to OnShowHandarbeit on the vmMM data
' context.
Imports System.Windows.Controls
Imports Datenmodel.Buchen

Public Class ucMM

    Private Sub btNewHand_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btNewHand.Click
        Dim vm As vmMM = TryCast(Me.DataContext, vmMM)
        vm.OnShowHandarbeit()
    End Sub

End Class
