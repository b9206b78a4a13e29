' Dialog handlers: OK and Cancel return the user's choice through DialogResult, and New forwards
' Mineraldüngung data management to the view model's parent.
Imports System.Windows
Imports Datenmodel.Buchen

Public Class fwpMDwaehlen
    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Me.DialogResult = False
    End Sub
    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Me.DialogResult = True
    End Sub
    Private Sub btNew_Click(sender As Object, e As RoutedEventArgs) Handles btNew.Click
        ' Expects a vmMdDetail as DataContext and calls its Parent rather than the dialog.
        Dim vm As vmMdDetail = TryCast(Me.DataContext, vmMdDetail)
        vm.Parent.OnDatenVerwalten(BuchungsBereich.Mineraldüngung)
    End Sub
End Class
