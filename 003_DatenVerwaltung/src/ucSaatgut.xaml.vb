' Seed list code-behind that routes edit and clone commands to the SaatgutVW view model in
' DataContext.
Imports System.Windows.Input

Public Class ucSaatgut

    ''' <summary>
    ''' The command parameter is read late-bound: its Daten becomes the current item, and then its
    ''' Id goes to OnItemEdit.
    ''' </summary>
    Private Sub OnItemEdit(sender As Object, e As ExecutedRoutedEventArgs)
        Dim vmDV = TryCast(Me.DataContext, Betriebsmittel.SaatgutVW)
        vmDV.AktuellesMittel = e.Parameter.Daten
        vmDV.OnItemEdit(e.Parameter.Daten.Id, False)
    End Sub
    Private Sub OnItemDelete(sender As Object, e As ExecutedRoutedEventArgs)
        Dim vmDV = TryCast(Me.DataContext, Betriebsmittel.SaatgutVW)

    End Sub
    Private Sub OnKlone(sender As Object, e As ExecutedRoutedEventArgs)
        Dim vmDV = TryCast(Me.DataContext, Betriebsmittel.SaatgutVW)
        vmDV.OnKloneEdit()
    End Sub
End Class
