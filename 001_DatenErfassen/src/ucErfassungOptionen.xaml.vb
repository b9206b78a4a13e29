' Passes an executed context-menu command's parameter, cast to the option event type, to the view
' model held in DataContext.
Imports System.Windows.Controls
Imports System.Windows.Input


Public Class ucErfassungOptionen
    Public Sub OnContexMenuEvent(sender As Object, arg As ExecutedRoutedEventArgs)
        Dim vm As vmErfassungsOptionen = TryCast(Me.DataContext, vmErfassungsOptionen)
        vm.OnMenuEvent(CType(arg.Parameter, ErfassungsOptionEventTyp))
    End Sub

End Class
