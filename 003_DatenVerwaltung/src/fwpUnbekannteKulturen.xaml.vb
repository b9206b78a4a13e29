' Ends the dialog through DialogResult, can open a file through the DuengebedarfMaster bound as
' DataContext, and copies an item's command parameter to the clipboard.
Imports System.Windows
Imports DatenVerwaltung.Duengebedarf

Public Class fwpUnbekannteKulturen
    Private Sub btOk_Click(sender As Object, e As RoutedEventArgs) Handles btOk.Click
        DialogResult = True
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        DialogResult = False
    End Sub

    Private Sub btOpen_Click(sender As Object, e As RoutedEventArgs) Handles btOpen.Click
        ' The user must confirm first, and only a Yes answer reaches the master.
        Dim res = MsgBox("Die Bearbeitung der Datei ist nicht selbsterklärend. Falls Sie Hilfe benötigen rufen Sie uns an:" & vbCrLf & vbCrLf &
                         "Tel: 0123 456789" & vbCrLf & vbCrLf &
                         "Wollen Sie dennoch die Datei öffnen?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "ProFlura")

        If res = MsgBoxResult.Yes Then
            ' DataContext must be a DuengebedarfMaster, because TryCast gives Nothing for any
            ' other type.
            Dim master = TryCast(DataContext, DuengebedarfMaster)
            master.OnShowKulturCSV()
        End If
    End Sub

    ''' <summary>
    ''' Handles a routed command by replacing the clipboard contents with the command parameter as
    ''' text.
    ''' </summary>
    Public Sub OnItemInfo(sender As Object, args As Input.ExecutedRoutedEventArgs)
        Clipboard.Clear()
        Clipboard.SetText(args.Parameter)
    End Sub
End Class
