' Code-behind for a Verpackung list window that forwards edit, delete and new actions to the
' VmVerpackungen in DataContext.
Imports System.Windows

Public Class fwpVerpackugen

    Public Sub OneEdit(sender As Object, args As Input.ExecutedRoutedEventArgs)
        Dim vm As VmVerpackungen = TryCast(DataContext, VmVerpackungen)
        vm.OnEdit(args.Parameter, False)
    End Sub

    Public Sub OnDelete(sender As Object, args As Input.ExecutedRoutedEventArgs)
        Dim vm As VmVerpackungen = TryCast(DataContext, VmVerpackungen)
        vm.OnDelete()
    End Sub

    Private Sub btNew_Click(sender As Object, e As RoutedEventArgs) Handles btNew.Click
        Dim vm As VmVerpackungen = TryCast(DataContext, VmVerpackungen)
        ' New passes Nothing with True, while edit passes the chosen item with False.
        vm.OnEdit(Nothing, True)

    End Sub

    Private Sub btClose_Click(sender As Object, e As RoutedEventArgs) Handles btClose.Click
        ' Setting DialogResult closes the modally shown window with a False result.
        DialogResult = False
    End Sub
End Class
