' Dialog code-behind that closes with DialogResult True only when the VMBuchen view model's
' OnDatumPrüfen returns True, optionally flagging the order for printing first. On every
' DataContext change it hands itself to that view model as BuchenWindow.
Imports System.Windows
Public Class fwpErfassung

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Dim vmb = TryCast(DataContext, VMBuchen)
        ' If OnDatumPrüfen returns False, DialogResult stays unset and the dialog remains open for
        ' correction.
        If vmb.OnDatumPrüfen Then DialogResult = True
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Me.DialogResult = False
    End Sub

    Private Sub btOKDruck_Click(sender As Object, e As RoutedEventArgs) Handles btOKDruck.Click
        Dim vmb = TryCast(DataContext, VMBuchen)
        If vmb.OnDatumPrüfen Then
            vmb.AuftragAusdrucken = True
            Me.DialogResult = True
        End If
    End Sub

    Private Sub fwpErfassung_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        Dim vmbKopf = TryCast(Me.DataContext, VMBuchen)
        If vmbKopf IsNot Nothing Then vmbKopf.BuchenWindow = Me
    End Sub
End Class
