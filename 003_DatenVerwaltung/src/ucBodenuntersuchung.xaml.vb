' Opens the BU-Stufen view through a fresh vmBuStufen, and the assignment view through the view
' model bound as DataContext.
Imports System.Windows
Imports DatenVerwaltung.Boden

Public Class ucBodenuntersuchung

    Private Sub btBUStufen_Click(sender As Object, e As RoutedEventArgs)
        ' A new view model is created on each click, so no state carries over between openings.
        Dim vm As New vmBuStufen()
        vm.ShowBUStufen()
    End Sub

    Private Sub btBUZuordnen_Click(sender As Object, e As RoutedEventArgs)
        Dim vm As vmBodenuntersuchung = TryCast(Me.DataContext, vmBodenuntersuchung)
        vm.OnShowZuodrnung()
    End Sub

End Class
