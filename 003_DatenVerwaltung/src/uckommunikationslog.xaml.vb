' Passes the clicked entry's command parameter as a file name to VmLogDaten.OnItemClick.
Imports System.Windows.Input

Public Class ucKommunikationslog

    Private Sub OnItemEdit(ByVal sender As Object, ByVal args As ExecutedRoutedEventArgs)
        Dim KL As VmLogDaten = TryCast(DataContext, VmLogDaten)
        KL.OnItemClick(args.Parameter)
    End Sub

End Class
