' OK and Cancel close the split dialog through DialogResult. Clear is passed on to the
' SchlagTeilen object in the data context.
Imports System.Windows

Public Class fwpSchlagTeilen
  Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
    DialogResult = True
  End Sub

  Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
    DialogResult = False
  End Sub

  Private Sub btClear_Click(sender As Object, e As RoutedEventArgs) Handles btClear.Click
    ' This expects the DataContext to be a SchlagTeilen; otherwise ST is Nothing.
    Dim ST As Anbauplan.SchlagTeilen = TryCast(DataContext, Anbauplan.SchlagTeilen)
    ST.OnClear
  End Sub
End Class
