' Dialog code-behind for sketch details. Cancel sets DialogResult to False, which closes the
' dialog. Edit and delete commands first make the command's parameter the view model's
' AktuellesDetail and then call OnEdit(False) or OnDelete. Add calls OnEdit(True) without setting
' AktuellesDetail.
Imports System.Windows
Imports System.Windows.Input
Imports Datenmodel.GrundDaten

Public Class fwpSkizzenDetail
    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        DialogResult = False
    End Sub

    Public Sub OnItemEdit(ByVal sender As Object, ByVal args As ExecutedRoutedEventArgs)
        Dim vm As Skizzen.VmSkizzenDetails = TryCast(DataContext, Skizzen.VmSkizzenDetails)
        vm.AktuellesDetail = args.Parameter
        vm.OnEdit(False)
    End Sub

    Public Sub OnItemDelete(ByVal sender As Object, ByVal args As ExecutedRoutedEventArgs)
        Dim vm As Skizzen.VmSkizzenDetails = TryCast(DataContext, Skizzen.VmSkizzenDetails)
        vm.AktuellesDetail = args.Parameter
        vm.OnDelete()
    End Sub

    Private Sub btAdd_Click(sender As Object, e As RoutedEventArgs) Handles btAdd.Click
        Dim vm As Skizzen.VmSkizzenDetails = TryCast(DataContext, Skizzen.VmSkizzenDetails)
        vm.OnEdit(True)
    End Sub
End Class
