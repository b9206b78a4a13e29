' Code-behind for the clone management window, which passes new and edit actions to the
' KlonVerwaltung view model found in DataContext.
Imports System.Windows
Imports System.Windows.Input

Public Class fwpKloneVerwaltung

    ''' <summary>
    ''' The edit command passes False and the New button passes True to the same OnEdit, so that
    ''' flag alone tells the two cases apart.
    ''' </summary>
    Sub OnEdit(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vmKN As Betriebsmittel.KlonVerwaltung = TryCast(DataContext, Betriebsmittel.KlonVerwaltung)
        vmKN.OnEdit(False)
    End Sub
    Private Sub btClose_Click(sender As Object, e As RoutedEventArgs) Handles btClose.Click
        DialogResult = True
    End Sub

    Private Sub btNew_Click(sender As Object, e As RoutedEventArgs) Handles btNew.Click
        Dim vmKN As Betriebsmittel.KlonVerwaltung = TryCast(DataContext, Betriebsmittel.KlonVerwaltung)
        vmKN.OnEdit(True)
    End Sub

End Class
