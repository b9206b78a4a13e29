' Each time DataContext becomes a SchlagBuchungen, it hands panContent to OnAddSchlagMAP, and
' other contexts are ignored.
Imports System.Windows
Imports Datenmodel

Public Class ucSchlaegeMAP

    Private Sub ucSchlaegeMAP_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        Dim vModel As SchlagBuchungen = TryCast(Me.DataContext, SchlagBuchungen)
        If vModel IsNot Nothing Then vModel.OnAddSchlagMAP(panContent)
    End Sub
End Class
