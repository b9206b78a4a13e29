' Forwards harvest list actions to the vmER in DataContext. Edit and delete first make the command
' parameter the current harvest entry, while the new button calls OnItemEdit(True) without
' selecting one.
Imports System.Windows
Imports Datenmodel
Imports Datenmodel.Buchen
Public Class ucERcontainer
    Public Sub OnItemEdit(sender As System.Object, args As System.Windows.Input.ExecutedRoutedEventArgs)
        Dim VM As vmER = TryCast(Me.DataContext, vmER)
        VM.AktuelleErnte = args.Parameter
        VM.OnItemEdit(False)
    End Sub


    Public Sub OnItemDelete(sender As System.Object, args As System.Windows.Input.ExecutedRoutedEventArgs)
        Dim VM As vmER = TryCast(Me.DataContext, vmER)
        VM.AktuelleErnte = args.Parameter
        VM.OnItemDelete()
    End Sub

    Private Sub btNeu_Click(sender As Object, e As RoutedEventArgs) Handles btNeu.Click
        Dim VM As vmER = TryCast(Me.DataContext, vmER)
        VM.OnItemEdit(True)
    End Sub
End Class
