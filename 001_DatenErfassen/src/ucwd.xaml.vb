' Handles the New button by asking the DetailMaster data context to manage data for the
' Wirtschaftsdünger booking area.
Imports System.Windows.Controls
Imports Datenmodel.Buchen

Public Class ucWD
    Private Sub btNew_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btNew.Click
        Dim DetailM As DetailMaster = TryCast(DataContext, DetailMaster)
        DetailM.OnDatenVerwalten(BuchungsBereich.Wirtschaftsdünger)
    End Sub
End Class
