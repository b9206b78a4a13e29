' Code-behind for the bulk intake dialog: OK and Cancel set the dialog result, while the supplier
' and new buttons hand off to the VmSammelZugang view model taken from DataContext.
Imports System.Windows

Public Class fwpSammelZugang
    Private Sub btOk_Click(sender As Object, e As RoutedEventArgs) Handles btOk.Click

        DialogResult = True
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        DialogResult = False

    End Sub

    ''' <summary>
    ''' Supplier selection is handled entirely by the view model's OnPartner.
    ''' </summary>
    Private Sub btLieferanten_Click(sender As Object, e As RoutedEventArgs) Handles btLieferanten.Click
        Dim vmSZ As Betriebsmittel.VmSammelZugang = TryCast(Me.DataContext, Betriebsmittel.VmSammelZugang)

        vmSZ.OnPartner()
    End Sub

    Private Sub btNeu_Click(sender As Object, e As RoutedEventArgs) Handles btNeu.Click
        Dim vmSZ As Betriebsmittel.VmSammelZugang = TryCast(Me.DataContext, Betriebsmittel.VmSammelZugang)

        vmSZ.OnAdd()
    End Sub

End Class
