' Code-behind for the farm dialog. Setting DialogResult closes a window opened with ShowDialog and
' returns that value. Item commands and the Add button are passed on to the VMBetrieb in
' DataContext.
Imports System.Windows
Imports System.Windows.Controls

Public Class fwpBetrieb
    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Me.DialogResult = True
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Me.DialogResult = False
    End Sub
    Public Sub OnItemDelete(sender As Object, args As System.Windows.Input.ExecutedRoutedEventArgs)

        ' TryCast gives Nothing when DataContext is not a VMBetrieb, and the next call would then
        ' throw NullReferenceException.
        Dim VM As Betriebsdaten.VMBetrieb = TryCast(Me.DataContext, Betriebsdaten.VMBetrieb)
        VM.OnNummerDelete()

    End Sub
    Public Sub OnItemEdit(sender As Object, args As System.Windows.Input.ExecutedRoutedEventArgs)

        Dim VM As Betriebsdaten.VMBetrieb = TryCast(Me.DataContext, Betriebsdaten.VMBetrieb)
        VM.OnNummerEdit(False)
    End Sub

    Private Sub btAdd_Click(sender As Object, e As RoutedEventArgs) Handles btAdd.Click
        Dim VM As Betriebsdaten.VMBetrieb = TryCast(Me.DataContext, Betriebsdaten.VMBetrieb)
        ' True starts a new number; OnItemEdit passes False to edit the existing one.
        VM.OnNummerEdit(True)
    End Sub
End Class
