' Code-behind for the empty-area dialog: Close returns False, and the edit command passes to the
' view model.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class fwpLeerFlaechen

    Private Sub btClose_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles btClose.Click
        Me.DialogResult = False
    End Sub

    ''' <summary>
    ''' Assumes DataContext is a VmLeerflaechen. Otherwise VM is Nothing and the call throws.
    ''' </summary>
    Sub OnItemEdit(sender As Object, args As ExecutedRoutedEventArgs)
        Dim VM = TryCast(Me.DataContext, Anbauplan.VmLeerflaechen)
        VM.OnNeuerAnbau()

    End Sub
End Class
