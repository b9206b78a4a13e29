' Code-behind for the dialog: Close ends it, and the add button calls OnEinpflegen on the bound
' ZusatzstoffAnlegen.
Imports System.Windows

Public Class fwpZusatzStoffe
    Private Sub btClose_Click(sender As Object, e As RoutedEventArgs) Handles btClose.Click
        ' Setting DialogResult closes a window shown with ShowDialog.
        Me.DialogResult = False
    End Sub

    Private Sub btEinpfelgen_Click(sender As Object, e As RoutedEventArgs) Handles btEinpfelgen.Click
        Dim dc As Pflanzenschutz.ZusatzstoffAnlegen = TryCast(Me.DataContext, Pflanzenschutz.ZusatzstoffAnlegen)
        dc.OnEinpflegen()
    End Sub
End Class
