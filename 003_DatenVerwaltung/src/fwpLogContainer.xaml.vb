' Log window; when it closes, it passes its position and size to VmLogDaten.SavePos, which saves
' them and lets ShowLog open the window again.
Imports System.ComponentModel

Public Class fwpLogContainer
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
    End Sub

    Private Sub fwpLogContainer_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Try
            Dim LD As VmLogDaten = TryCast(DataContext, VmLogDaten)
            LD.SavePos(Left, Top, Height, Width)

        Catch ex As Exception

        End Try
    End Sub
End Class
