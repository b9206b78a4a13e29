Imports System.Windows

''' <summary>
''' Interaction logic for fwpBeaconZeitpunkt.xaml
''' </summary>
Public Class fwpBeaconZeitpunkt

    ''' <summary>
    ''' Setting DialogResult closes the dialog and makes ShowDialog return False.
    ''' </summary>
    Private Sub btClose_Click(sender As Object, e As RoutedEventArgs) Handles btClose.Click
        DialogResult = False
    End Sub
End Class
