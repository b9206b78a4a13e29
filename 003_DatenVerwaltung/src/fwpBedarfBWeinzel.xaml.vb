' Code-behind of a dialog window: OK closes it with DialogResult True, while Cancel and
' ExternerAbbruch close it with False.
Imports System.Windows
Imports System.Windows.Controls

Public Class fwpBedarfBWeinzel

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        DialogResult = False
    End Sub

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        DialogResult = True
    End Sub

    ''' <summary>
    ''' Lets outside code close the dialog as cancelled; setting DialogResult works only while the
    ''' window is shown with ShowDialog.
    ''' </summary>
    Public Sub ExternerAbbruch()
        DialogResult = False
    End Sub
End Class
