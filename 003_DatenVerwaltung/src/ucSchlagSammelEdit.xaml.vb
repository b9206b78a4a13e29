Imports System.Windows
Imports Datenmodel

Partial Public Class ucSchlagSammelEdit
    ''' <summary>
    ''' Speichere also closes the window.
    ''' </summary>
    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Dim VM As VmSchlagSammelEdit = TryCast(Me.DataContext, VmSchlagSammelEdit)
        VM.Speichere()
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Dim VM As VmSchlagSammelEdit = TryCast(Me.DataContext, VmSchlagSammelEdit)
        VM.Close()
    End Sub

    ''' <summary>
    ''' The "Gemarkung" column is kept only for farms in Rheinland-Pfalz. The loop runs backwards, so
    ''' RemoveAt does not shift indexes not yet visited, and it stops at the first match.
    ''' </summary>
    Private Sub fwpSchlagSammelEdit_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Dim VM As VmSchlagSammelEdit = TryCast(Me.DataContext, VmSchlagSammelEdit)
        If VM.DModell.AktuellerBetrieb.BLand <> LaenderEnum.DE_RheinlandPfalz Then
            Dim n As Integer = lvwSchlagView.Columns.Count
            For i As Integer = n - 1 To 0 Step -1
                If lvwSchlagView.Columns(i).Header = "Gemarkung" Then
                    lvwSchlagView.Columns.RemoveAt(i)
                    Exit For
                End If
            Next
        End If
    End Sub

End Class
