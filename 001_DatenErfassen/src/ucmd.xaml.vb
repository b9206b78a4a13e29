' When New is clicked, asks the DetailMaster DataContext to manage data for the Mineraldüngung
' booking area.
Imports System.Windows
Imports Datenmodel.Buchen
Imports System.Windows.Media.Animation

Public Class ucMD

    Private Sub btNew_Click(sender As Object, e As RoutedEventArgs) Handles btNew.Click
        Dim vm As DetailMaster = TryCast(Me.DataContext, DetailMaster)
        vm.OnDatenVerwalten(BuchungsBereich.Mineraldüngung)
    End Sub

End Class
