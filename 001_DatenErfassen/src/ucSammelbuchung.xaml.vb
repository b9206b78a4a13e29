' Passes each button click to the VMBuchen held in DataContext, calling OnAlleWählen,
' OnVorlageLöschen, OnVorlageSpeichern or OnVorlageÄndern.
Imports System.Windows

Public Class ucSammelbuchung

    Private Sub btAlle_Click(sender As Object, e As RoutedEventArgs) Handles btAlle.Click
        ' TryCast gives Nothing when DataContext is not a VMBuchen, so a VMBuchen must be set
        ' before a click.
        Dim vm As VMBuchen = TryCast(Me.DataContext, VMBuchen)
        vm.OnAlleWählen()
    End Sub

    Private Sub btListeDelete_Click(sender As Object, e As RoutedEventArgs) Handles btListeDelete.Click
        Dim vm As VMBuchen = TryCast(Me.DataContext, VMBuchen)
        vm.OnVorlageLöschen()
    End Sub

    Private Sub btListeNew_Click(sender As Object, e As RoutedEventArgs) Handles btListeNew.Click
        Dim vm As VMBuchen = TryCast(Me.DataContext, VMBuchen)
        ' The New button maps to OnVorlageSpeichern and the Save button maps to OnVorlageÄndern.
        vm.OnVorlageSpeichern()
    End Sub

    Private Sub btListeSave_Click(sender As Object, e As RoutedEventArgs) Handles btListeSave.Click
        Dim vm As VMBuchen = TryCast(Me.DataContext, VMBuchen)
        vm.OnVorlageÄndern()
    End Sub
End Class
