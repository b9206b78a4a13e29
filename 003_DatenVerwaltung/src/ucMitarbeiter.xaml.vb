' Routes the list commands and the New button to the MitarbeiterVW in DataContext. Edit and the
' second delete forward the routed command parameter as the item.
Imports System.Windows
Imports System.Windows.Input
Imports DatenVerwaltung.MitarbeiterVerwaltung

Public Class ucMitarbeiter

    Public Sub OnItemEdit(sender As Object, args As ExecutedRoutedEventArgs)
        Dim pVM As MitarbeiterVW = TryCast(DataContext, MitarbeiterVW)

        pVM.OnMitarbeiterEdit(args.Parameter, False)
    End Sub
    Public Sub OnItemDelete(sender As Object, args As ExecutedRoutedEventArgs)
        Dim pVM As MitarbeiterVW = TryCast(DataContext, MitarbeiterVW)
        ' This delete passes no parameter; the command parameter is not used here.
        pVM.OnMitarbeiterDelete()
    End Sub

    Public Sub OnItem2Delete(sender As Object, args As ExecutedRoutedEventArgs)
        Dim pVM As MitarbeiterVW = TryCast(DataContext, MitarbeiterVW)

        pVM.OnOhneZuordnungLöschen(args.Parameter)
    End Sub

    Private Sub btNew_Click(sender As Object, e As RoutedEventArgs) Handles btNew.Click
        Dim pVM As MitarbeiterVW = TryCast(DataContext, MitarbeiterVW)

        ' The same edit method as OnItemEdit, but with Nothing as the item and True instead of
        ' False as the flag.
        pVM.OnMitarbeiterEdit(Nothing, True)
    End Sub
End Class
