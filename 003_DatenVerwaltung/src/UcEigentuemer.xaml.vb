' Code-behind for ucEigentuemer that passes owner edit and delete actions, the new button and a
' double-click on to FlurstueckeVW in DataContext. The double-click path finds its item through
' keyboard focus and swallows any error, while the command handlers pass their parameter straight
' through.
Imports System.Windows
Imports System.Windows.Input

Public Class ucEigentuemer


    Public Sub DoppelClick()
        ' The focused element's DataContext serves as the row item. The ?. gives Nothing when
        ' focus is not on a FrameworkElement.
        Dim item = TryCast(Keyboard.FocusedElement, FrameworkElement)?.DataContext

        Try
            If item Is Nothing Then
            Else
                Dim vm = TryCast(DataContext, FlurstueckeVW)
                ' item is typed Object, so ID is resolved late-bound. A missing member or a
                ' failing call lands in the empty Catch and is ignored.
                vm.OnEigentümerEdit(item.ID)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub OnEingentümerEdit(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vm = TryCast(DataContext, FlurstueckeVW)
        vm.OnEigentümerEdit(args.Parameter)
    End Sub

    Public Sub OnEigentümerDelete(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vm = TryCast(DataContext, FlurstueckeVW)
        vm.OnEigentümerDelete(args.Parameter)
    End Sub

    Private Sub btNew_Click(sender As Object, e As RoutedEventArgs) Handles btNew.Click
        Dim vm = TryCast(DataContext, FlurstueckeVW)
        ' Called with no argument, unlike the edit command, which always passes its parameter.
        vm.OnEigentümerEdit()
    End Sub
End Class
