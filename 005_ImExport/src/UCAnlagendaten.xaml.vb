' Code-behind for a user control that forwards a delete command, and the command chosen in the
' cbBefehl list, to the VmAnlagendaten in its DataContext.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class ucAnlagenDaten


    Public Sub OnDelete(ByVal sender As Object, ByVal args As ExecutedRoutedEventArgs)
        Dim schlaege = TryCast(Me.DataContext, TorveTra.VmAnlagendaten)
        schlaege.OnSchlagDeleteSmartSpray()
    End Sub

    ''' <summary>Runs the command chosen in the list on the selected plot.</summary>
    Private Sub btBefehl_Click(sender As Object, e As RoutedEventArgs) Handles btBefehl.Click
        ' The ?. operator skips the call when DataContext is not a VmAnlagendaten, and nothing
        ' runs when no command is chosen.
        If cbBefehl.SelectedItem IsNot Nothing Then TryCast(Me.DataContext, TorveTra.VmAnlagendaten)?.OnBefehl(CStr(cbBefehl.SelectedItem))
    End Sub

End Class
