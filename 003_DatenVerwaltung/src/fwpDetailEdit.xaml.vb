' Code-behind that forwards button clicks to the VmSkizzenDetailEdit in DataContext. Cancel and OK
' go to its Parent as OnCancel(True) and OnOK, while Clear calls OnClear on the view model itself.
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports ProFluraHelp
Public Class fwpDetailEdit
    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Dim vm As Skizzen.VmSkizzenDetailEdit = TryCast(DataContext, Skizzen.VmSkizzenDetailEdit)
        vm.Parent.OnCancel(True)
    End Sub

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Dim vm As Skizzen.VmSkizzenDetailEdit = TryCast(DataContext, Skizzen.VmSkizzenDetailEdit)
        vm.Parent.OnOK()
    End Sub

    Private Sub btClear_Click(sender As Object, e As RoutedEventArgs) Handles btClear.Click
        Dim vm As Skizzen.VmSkizzenDetailEdit = TryCast(DataContext, Skizzen.VmSkizzenDetailEdit)
        vm.OnClear()

    End Sub
End Class
