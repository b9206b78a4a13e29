' Code-behind for an edit dialog: OK and Cancel close it through DialogResult, and four command
' handlers pass delete and attach requests to the VmAnlageEdit in the DataContext. Each handler
' reads DataContext at the moment the command runs, so it acts on whichever view model is bound
' then.
Imports System.Windows
Imports System.Windows.Input

Public Class fwpAnlageEdit
    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        ' Setting DialogResult closes a window opened with ShowDialog, and ShowDialog then returns
        ' this value.
        Me.DialogResult = False
    End Sub

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Me.DialogResult = True
    End Sub

    ''' <summary>
    ''' The sender and ExecutedRoutedEventArgs signature matches an Executed handler of a command
    ''' binding.
    ''' </summary>
    Public Sub OnDeleteProFlura(ByVal sender As Object, ByVal args As ExecutedRoutedEventArgs)

        Dim anlage = TryCast(Me.DataContext, TorveTra.VmAnlageEdit)
        anlage.OnProFluraDelete()

    End Sub
    Public Sub OnDeleteSmartSpray(ByVal sender As Object, ByVal args As ExecutedRoutedEventArgs)

        Dim anlage = TryCast(Me.DataContext, TorveTra.VmAnlageEdit)
        anlage.OnSmartSprayDelete()

    End Sub
    Public Sub OnAttachPFlura(ByVal sender As Object, ByVal args As ExecutedRoutedEventArgs)

        Dim anlage = TryCast(Me.DataContext, TorveTra.VmAnlageEdit)
        anlage.OnProFluraAttach()

    End Sub
    Public Sub OnAttachSSpray(ByVal sender As Object, ByVal args As ExecutedRoutedEventArgs)

        Dim anlage = TryCast(Me.DataContext, TorveTra.VmAnlageEdit)
        anlage.OnSmartSprayAttach()

    End Sub
End Class
