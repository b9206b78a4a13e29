' Code-behind for ucGemarkung that passes edit, delete and new actions on to FlurstueckeVW in
' DataContext. Double-click takes the focused element's DataContext as the item, and any error
' raised there is ignored.
Imports System.Windows
Imports System.Windows.Input

Public Class ucGemarkung


    Public Sub DoppelClick()
        Dim item = TryCast(Keyboard.FocusedElement, FrameworkElement)?.DataContext

        Try
            If item Is Nothing Then
            Else
                Dim vm = TryCast(DataContext, FlurstueckeVW)
                ' Late-bound ID on an Object. A failure here goes to the empty Catch.
                vm.OnGemarkungEdit(item.ID)
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Sub OnItemEdit(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vm = TryCast(DataContext, FlurstueckeVW)
        vm.OnGemarkungEdit(args.Parameter)
    End Sub

    Public Sub OnItemDelete(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vm = TryCast(DataContext, FlurstueckeVW)
        vm.OnGemarkungDelete(args.Parameter)
    End Sub

    Private Sub btNew_Click(sender As Object, e As RoutedEventArgs) Handles btNew.Click
        Dim vm = TryCast(DataContext, FlurstueckeVW)
        ' No argument, as opposed to the edit command's parameter.
        vm.OnGemarkungEdit()
    End Sub
End Class
