' Code-behind for a modal dialog: OK and Cancel set DialogResult, which closes the window and
' becomes the value returned by ShowDialog. When a vmGemueseSatz becomes the DataContext, its
' ucSkizzen control is placed into panControl.
Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Interaktionslogik für fwpSatzErdbeeren.xaml
''' </summary>
Public Class fwpSatzErdbeeren
    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        DialogResult = False
    End Sub

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        DialogResult = True
    End Sub

    Private Sub fwpGemueseSatz_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        Dim VM = TryCast(Me.DataContext, vmGemueseSatz)
        panControl.Children.Add(VM.ucSkizzen)
    End Sub

End Class
