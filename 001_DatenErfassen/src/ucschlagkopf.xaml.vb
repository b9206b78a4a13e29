' For an edit command, it runs the model's Edit context action, but only while a current Schlag
' exists.
Imports System.Windows.Input
Imports Datenmodel

Public Class ucSchlagKopf


    Public Sub OnItemEdit(ByVal sender As Object, ByVal args As ExecutedRoutedEventArgs)
        Dim vModel As SchlagBuchungen = TryCast(Me.DataContext, SchlagBuchungen)
        If Not vModel.AktuellerSchlag Is Nothing Then vModel.OnContexMenu(SchlagEventTyp.Edit)
    End Sub
End Class
