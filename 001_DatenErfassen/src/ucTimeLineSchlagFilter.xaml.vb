' Code-behind for a filter control. Its context-menu handler passes the command parameter to the
' data context's SBuchungen.OnFilterKulturCommand through late binding.
Imports System.Windows

Public Class ucTimeLineSchlagFilter
    Private Sub ucTimeLineSchlagFilter_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged

    End Sub
    Public Sub OnContexMenuEvent(sender As Object, arg As Input.ExecutedRoutedEventArgs)
        DataContext.SBuchungen.OnFilterKulturCommand(arg.Parameter)
    End Sub
End Class
