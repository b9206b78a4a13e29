' Code-behind class whose only handler, for text changes, is empty.
Imports System.Windows.Controls

Public Class ucBioDiversität
    Private Sub TextBox_TextChanged(sender As Object, e As TextChangedEventArgs)

    End Sub
End Class
