' Code-behind for a selection dialog: OK and Cancel close it by setting the window's DialogResult,
' while the new-entry button hands off to the view model's parent.
Imports Datenmodel.Buchen

Public Class fwpPSwahl
    Private Sub btOK_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btOK.Click
        Me.DialogResult = True
    End Sub

    Private Sub btCancel_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btCancel.Click
        Me.DialogResult = False
    End Sub

    Private Sub btNewPS_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btNewPS.Click
        Dim vm As vmPSDetail = TryCast(Me.DataContext, vmPSDetail)
        ' Opens data management for BuchungsBereich.Pflanzenschutz through the parent of the
        ' vmPSDetail data context.
        vm.Parent.OnDatenVerwalten(BuchungsBereich.Pflanzenschutz)
    End Sub

End Class
