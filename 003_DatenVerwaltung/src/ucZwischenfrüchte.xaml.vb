' Command handlers for list items: each takes the list element passed as the command parameter,
' makes it the view model's AktuelleZwischenfrucht, then asks the view model to edit or delete it.
Imports System.Windows
Public Class ucZwischenfrüchte


    Private Sub OnItemEdit(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Dim VM = TryCast(Me.DataContext, Betriebsmittel.ZwischenfruchtVW)
        ' The element is assigned before the call below because OnItemEdit is not passed the
        ' element itself.
        VM.AktuelleZwischenfrucht = CType(e.Parameter, Betriebsmittel.VMZfListElement)
        VM.OnItemEdit(Nothing, False)

    End Sub

    Private Sub OnItemDelete(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Dim VM = TryCast(Me.DataContext, Betriebsmittel.ZwischenfruchtVW)
        ' OnMittelDelete gets no argument, so the element it acts on is the one assigned here.
        VM.AktuelleZwischenfrucht = CType(e.Parameter, Betriebsmittel.VMZfListElement)
        VM.OnMittelDelete()
    End Sub
End Class
