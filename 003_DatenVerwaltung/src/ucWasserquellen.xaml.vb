' Water source list code-behind that passes edit and delete commands to the WasserVW view model in
' DataContext.
Imports System.Windows.Input

Public Class ucWasserquellen
    Private Sub OnItemEdit(sender As Object, e As ExecutedRoutedEventArgs)
        Dim vmDV = TryCast(Me.DataContext, Betriebsmittel.WasserVW)
        ' Unlike ucSaatgut, this passes the whole command parameter to OnItemEdit.
        vmDV.OnItemEdit(e.Parameter, False)
    End Sub
    Private Sub OnItemDelete(sender As Object, e As ExecutedRoutedEventArgs)
        Dim vmDV = TryCast(Me.DataContext, Betriebsmittel.WasserVW)
        vmDV.OnMittelDelete()
    End Sub
End Class
