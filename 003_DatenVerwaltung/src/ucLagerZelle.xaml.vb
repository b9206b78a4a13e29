' The delete button hands removal of the cell to its VmZelleEdit DataContext.
Imports System.Windows
Public Class ucLagerZelle
  Private Sub btnDelete_Click(sender As Object, e As RoutedEventArgs) Handles btnDelete.Click
    Dim VmLZ = TryCast(Me.DataContext, LagerVerwaltung.VmZelleEdit)
    VmLZ.OnDelete()
  End Sub
End Class
