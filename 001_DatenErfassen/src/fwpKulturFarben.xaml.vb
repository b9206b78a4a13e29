' Dialog closed by its OK and Cancel buttons with DialogResult True or False, which ends
' ShowDialog so the caller reads the choice from its return value.
Imports System.Windows
Imports System.Windows.Input

Public Class fwpKulturFarben
    Public Sub OnFarbeEdit(sender As Object, args As ExecutedRoutedEventArgs)

    End Sub
    Public Sub OnFarbeDelete(sender As Object, args As ExecutedRoutedEventArgs)

    End Sub
    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Me.DialogResult = False
    End Sub

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Me.DialogResult = True
    End Sub

End Class
