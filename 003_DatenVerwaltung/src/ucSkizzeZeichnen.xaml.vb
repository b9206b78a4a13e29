' Forwards the drawing control's button clicks and delete command to the view model in its
' DataContext, which does the actual saving, clearing, deleting and location search.
Imports System.Windows
Imports System.Windows.Input

Public Class ucSkizzeZeichnen
    Private Sub btSave_Click(sender As Object, e As RoutedEventArgs) Handles btSave.Click
        Dim vm As Skizzen.vmSkizzenZeichnen = TryCast(Me.DataContext, Skizzen.vmSkizzenZeichnen)
        vm.OnSave()
    End Sub

    Private Sub btClear_Click(sender As Object, e As RoutedEventArgs) Handles btClear.Click
        Dim vm As Skizzen.vmSkizzenZeichnen = TryCast(Me.DataContext, Skizzen.vmSkizzenZeichnen)
        vm.OnClear()
    End Sub

    ''' <summary>
    ''' Executed handler for a routed command, so the command parameter must convert to a Guid for
    ''' the CType to succeed.
    ''' </summary>
    Private Sub OnItemDelete(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vm As Skizzen.vmSkizzenZeichnen = TryCast(Me.DataContext, Skizzen.vmSkizzenZeichnen)
        vm.OnSkizzeDelete(CType(args.Parameter, Guid))
    End Sub

    Private Sub btPosition_Click(sender As Object, e As RoutedEventArgs) Handles btPosition.Click
        Dim vm As Skizzen.vmSkizzenZeichnen = TryCast(Me.DataContext, Skizzen.vmSkizzenZeichnen)
        ' Passes the location box's raw text, leaving any parsing or lookup to the view model.
        vm.OnPositionSuchen(txOrt.Text)
    End Sub

End Class
