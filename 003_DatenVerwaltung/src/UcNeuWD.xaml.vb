' Two buttons hand work to the WirtschaftsdüngerVW in the DataContext: one opens the animal stock
' with argument 0, the other starts a new entry.
Imports System.Windows
Imports System.Windows.Controls
Imports DatenVerwaltung.Betriebsmittel

Public Class ucNeuWD
    Private Sub btNeuTier_Click(sender As Object, e As RoutedEventArgs) Handles btNeuTier.Click
        Dim Daten As WirtschaftsdüngerVW = TryCast(DataContext, WirtschaftsdüngerVW)
        Daten.OnTierBestand(0)
    End Sub

    Private Sub btNeuWD_Click(sender As Object, e As RoutedEventArgs) Handles btNeuWD.Click
        Dim Daten As WirtschaftsdüngerVW = TryCast(DataContext, WirtschaftsdüngerVW)
        ' Nothing with True marks a new entry, where existing ones pass False.
        Daten.OnItemEdit(Nothing, True)
    End Sub
End Class
