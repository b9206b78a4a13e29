' Code-behind whose edit command calls OnSorten on the VmSorteBestellung in DataContext and
' ignores the command parameter, while delete does nothing.
Imports System.Windows.Input
Imports Datenmodel
Imports Datenmodel.Buchen
Imports DatenVewaltung
Imports IXRIRIO.Interfaces

Public Class ucBestellSorte
    Public Sub OnItemEdit(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vm = TryCast(Me.DataContext, VmSorteBestellung)
        vm.OnSorten()
    End Sub

    Public Sub OnItemDelete(sender As Object, args As ExecutedRoutedEventArgs)

    End Sub

End Class
