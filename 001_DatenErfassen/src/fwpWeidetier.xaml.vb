''' <summary>
''' Dialog whose OK and Cancel buttons close it with a DialogResult of True or False.
''' </summary>
Public Class fwpWeidetier
    Private Sub btOk_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btOk.Click
        Me.DialogResult = True
    End Sub

    Private Sub btCancel_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btCancel.Click
        Me.DialogResult = False
    End Sub
End Class
