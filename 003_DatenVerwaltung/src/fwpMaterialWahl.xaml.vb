Imports System.Windows

Partial Public Class fwpMaterialWahl
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Me.DialogResult = False
    End Sub

    ''' <summary>
    ''' Setting DialogResult closes a window opened with ShowDialog and returns this value to the
    ''' caller.
    ''' </summary>
    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Me.DialogResult = True
    End Sub
End Class
