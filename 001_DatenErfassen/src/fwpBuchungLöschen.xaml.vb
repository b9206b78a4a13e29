' Confirmation dialog for deleting bookings: each of the two buttons calls single or collective
' deletion on the SchlagBuchungen data context, then closes with True; the close button returns
' False without deleting.
Imports System.Windows

Public Class fwpBuchungLöschen
    Private Sub btEinzel_Click(sender As Object, e As RoutedEventArgs) Handles btEinzel.Click
        Dim M = TryCast(Me.DataContext, SchlagBuchungen)
        M.OnDeleteEinzel()
        Me.DialogResult = True
    End Sub

    Private Sub btSammel_Click(sender As Object, e As RoutedEventArgs) Handles btSammel.Click
        Dim M = TryCast(Me.DataContext, SchlagBuchungen)
        M.OnDeleteSammel()
        Me.DialogResult = True
    End Sub

    Private Sub btclose_Click(sender As Object, e As RoutedEventArgs) Handles btclose.Click
        Me.DialogResult = False
    End Sub
End Class
