''' <summary>
''' Interaktionslogik für fwpVorlageAnlegen.xaml
''' </summary>
Partial Public Class fwpVorlageAnlegen
    Inherits System.Windows.Window

    ''' <summary>
    ''' Setting DialogResult closes the dialog and makes ShowDialog return False; the OK handler
    ''' returns True the same way.
    ''' </summary>
    Private Sub btCancel_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btCancel.Click
        Me.DialogResult = False
    End Sub

    Private Sub btOK_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btOK.Click
        Me.DialogResult = True
    End Sub
End Class
