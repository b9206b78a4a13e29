' Code-behind for ucKontrollen that passes edit, delete and new actions on to the
' Kontrolle.KontrollenVW held in DataContext. DataContext must be that view model, because TryCast
' gives Nothing otherwise and each call would then fail.
Imports System.Windows
Imports System.Windows.Input

Public Class ucKontrollen

    Private Sub OnItemEdit(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vm = TryCast(DataContext, Kontrolle.KontrollenVW)
        ' False goes with an existing item passed as the command parameter, while the new button
        ' passes Nothing with True.
        vm.OnItemEdit(args.Parameter, False)
    End Sub

    Private Sub OnItemDelete(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vm = TryCast(DataContext, Kontrolle.KontrollenVW)
        vm.OnItemDelete(args.Parameter)
    End Sub

    Private Sub btNeu_Click(sender As Object, e As RoutedEventArgs) Handles btnNeu.Click
        Dim vm = TryCast(DataContext, Kontrolle.KontrollenVW)
        vm.OnItemEdit(Nothing, True)
    End Sub

End Class
