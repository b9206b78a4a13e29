' Code-behind for a record dialog: OK and Cancel set DialogResult, and the area-insert button
' delegates to the VMSatz held in DataContext.
Imports System.Windows
Imports System.Windows.Controls

Public Class fwpObstSatz

  Public Sub New()
    InitializeComponent()
  End Sub

  Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
    Me.DialogResult = True
  End Sub

  Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
    Me.DialogResult = False
  End Sub

  Private Sub btFlaecheInsert_Click(sender As Object, e As RoutedEventArgs) Handles btFlaecheInsert.Click
    ' Requires a VMSatz DataContext, since TryCast gives Nothing otherwise.
    Dim vm As VMSatz = TryCast(Me.DataContext, VMSatz)
    vm.OnFlaecheInsert()
  End Sub
End Class
