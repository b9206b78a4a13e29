Public Class fwpArtenreichtum

    ''' <summary>
    ''' Setting DialogResult closes the window. ShowDialog then returns True, and only then is the
    ''' booking saved.
    ''' </summary>
    Private Sub btOk_Click(sender As Object, e As RoutedEventArgs) Handles btOk.Click
        DialogResult = True
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        DialogResult = False
    End Sub
End Class
