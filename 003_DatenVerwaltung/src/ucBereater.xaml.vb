Imports System.Windows
Imports System.Windows.Input

''' <summary>
''' Forwards the control's button clicks and its XAML-bound delete command to the MitarbeiterVW view
''' model in its DataContext, which does the work.
''' </summary>
Public Class ucBereater
    Private Sub btNeu_Click(sender As Object, e As RoutedEventArgs) Handles btNeu.Click
        ' The DataContext must be a MitarbeiterVW, or TryCast yields Nothing and the next call
        ' throws.
        Dim DC = TryCast(DataContext, MitarbeiterVerwaltung.MitarbeiterVW)
        DC.OnNeuBerater()
    End Sub
    ''' <summary>
    ''' This is attached to a CommandBinding's Executed event from the XAML.
    ''' </summary>
    Private Sub OnBeraterDelete(sender As Object, args As ExecutedRoutedEventArgs)
        Dim DC = TryCast(DataContext, MitarbeiterVerwaltung.MitarbeiterVW)
        ' Passes on the command parameter from the XAML binding unchanged.
        DC.OnBeraterDelete(args.Parameter)
    End Sub

    Private Sub btAktuall_Click(sender As Object, e As RoutedEventArgs) Handles btAktuall.Click
        Dim DC = TryCast(DataContext, MitarbeiterVerwaltung.MitarbeiterVW)
        DC.DienstleisterView.Refresh()
    End Sub
End Class
