' Each time DataContext becomes a SchlagBuchungen, it passes panelMap to OnAddSchlagView, and
' other contexts are ignored.
Imports System.Windows
Imports Datenmodel
Public Class ucSchlagKarte


    Private Sub ucSchlagKarte_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        Dim vModel As SchlagBuchungen = TryCast(Me.DataContext, SchlagBuchungen)
        If vModel IsNot Nothing Then vModel.OnAddSchlagView(panelMap)
    End Sub
End Class
