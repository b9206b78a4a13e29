Imports System.Windows

Public Class fwpFarmblick
    Private Sub btClose_Click(sender As Object, e As RoutedEventArgs) Handles btClose.Click
        ' Setting DialogResult closes a window opened with ShowDialog and returns False to the
        ' caller.
        Me.DialogResult = False
    End Sub

    Private Sub btExportFeldgrenzen_Click(sender As Object, e As RoutedEventArgs) Handles btExportFeldgrenzen.Click
        ' DataContext must be a Comunication, or TryCast gives Nothing and the next call throws
        ' NullReferenceException.
        Dim Com = TryCast(DataContext, FarmBlick.Comunication)
        Com.FarmblickSkizzenExport()
    End Sub

    Private Sub btFB_Click(sender As Object, e As RoutedEventArgs) Handles btFB.Click
        Dim Com = TryCast(DataContext, FarmBlick.Comunication)
        Com.OnFblick()
    End Sub

    Private Sub btSchreiben_Click(sender As Object, e As RoutedEventArgs) Handles btSchreiben.Click
        Dim Com = TryCast(DataContext, FarmBlick.Comunication)
        Com.OnSenden()
    End Sub

    Private Sub btErstellen_Click(sender As Object, e As RoutedEventArgs) Handles btErstellen.Click
        Dim Com = TryCast(DataContext, FarmBlick.Comunication)
        Com.OnEditAPK()
    End Sub
End Class
