' Routes the add and remove commands to the SchlagZusammenlegen object set as the data context. OK
' and Cancel close the dialog through DialogResult.
Imports System.Windows
Imports System.Windows.Input
Imports Datenmodel.GrundDaten.Schlaege
Partial Public Class fwpZusammenlegen
  Private Sub OnAddSchlag(sender As Object, args As ExecutedRoutedEventArgs)
    Dim ST As Anbauplan.SchlagZusammenlegen = TryCast(DataContext, Anbauplan.SchlagZusammenlegen)
    ST.OnAddSchlag()
  End Sub

  Private Sub OnRemoveSchlag(sender As Object, args As ExecutedRoutedEventArgs)
    Dim ST As Anbauplan.SchlagZusammenlegen = TryCast(DataContext, Anbauplan.SchlagZusammenlegen)
    ' The command parameter becomes AktuellNeuer before removal, so OnRemoveSchlag acts on the
    ' entry the command was invoked for.
    ST.AktuellNeuer = args.Parameter
    ST.OnRemoveSchlag()
  End Sub

  Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
    DialogResult = False
  End Sub

  Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
    DialogResult = True
  End Sub
End Class
