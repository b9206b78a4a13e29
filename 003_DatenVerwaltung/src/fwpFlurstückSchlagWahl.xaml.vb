' Code-behind for a selection dialog: OK and Cancel close it with a DialogResult, and the area
' button hands off to the view model in DataContext.
Imports System.Windows
Imports System.Windows.Controls


Public Class fwpFlurstückSchlagWahl

  Public Sub New()
    InitializeComponent()
  End Sub

  Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
    Me.DialogResult = True
  End Sub

  Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
    Me.DialogResult = False
  End Sub

  Private Sub btFläche_Click(sender As Object, e As RoutedEventArgs) Handles btFläche.Click
    ' DataContext must be a VMFlurstückwahl, because TryCast otherwise yields Nothing and the next
    ' call throws.
    Dim vm As VMFlurstückwahl = TryCast(Me.DataContext, VMFlurstückwahl)
    vm.OnFlächeÜbernehmen()
  End Sub
End Class
