' Window that passes animal-stock commands and button clicks to the vmTierbestand set as its
' DataContext, so every handler requires that DataContext. Edit and delete hand on the command
' parameter, the new button asks for a blank record, and another button starts OnWDRechnen. Close
' returns False through DialogResult.
Imports System.Windows
Imports DatenVerwaltung.Betriebsmittel
Imports Datenmodel
Public Class fwpTierbestand
    Public Sub OnEditTiere(sender As Object, args As Input.ExecutedRoutedEventArgs)
        Dim Daten As vmTierbestand = TryCast(DataContext, vmTierbestand)
        ' False marks the parameter as an existing entry.
        Daten.OnTierEdit(args.Parameter, False)
        Exit Sub
    End Sub
    Public Sub OnDeleteTier(sender As Object, args As Input.ExecutedRoutedEventArgs)
        Dim Daten As vmTierbestand = TryCast(DataContext, vmTierbestand)
        Daten.OnTierDelete(args.Parameter)
        Exit Sub
    End Sub
    Public Sub NavigateToHIT()
        ' UseShellExecute lets the shell open the web address in the default browser instead of
        ' starting it as a program.
        Dim psi As New System.Diagnostics.ProcessStartInfo() With {
            .FileName = "https://www.hi-tier.de",
            .UseShellExecute = True
        }
        System.Diagnostics.Process.Start(psi)
    End Sub
    Private Sub btNeu_Click(sender As Object, e As RoutedEventArgs) Handles btNeu.Click
        Dim Daten As vmTierbestand = TryCast(DataContext, vmTierbestand)
        ' Nothing with True asks for a new entry instead of editing one.
        Daten.OnTierEdit(Nothing, True)
        Exit Sub
    End Sub
    Private Sub btWDrechnen_Click(sender As Object, e As RoutedEventArgs) Handles btWDrechnen.Click
        Dim Daten As vmTierbestand = TryCast(DataContext, vmTierbestand)
        Daten.OnWDRechnen()
        Exit Sub
    End Sub

    Private Sub btClose_Click(sender As Object, e As RoutedEventArgs) Handles btClose.Click
        ' Setting DialogResult closes the window and gives False to the caller of ShowDialog.
        DialogResult = False
        Exit Sub
    End Sub


End Class
