' Partner list control that passes commands to the vmPartner in DataContext. Note that OnEdit
' takes the item first and the is-new flag second, which is the reverse of
' BetriebeVW.OnBetriebEdit.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class ucPartnerListe
    Public Sub OnItemEdit(sender As Object, args As ExecutedRoutedEventArgs)
        Dim VM As Betriebsdaten.vmPartner = TryCast(Me.DataContext, Betriebsdaten.vmPartner)
        VM.OnEdit(args.Parameter, False)
    End Sub

    Public Sub OnItemDelete(sender As Object, args As ExecutedRoutedEventArgs)
        Dim VM As Betriebsdaten.vmPartner = TryCast(Me.DataContext, Betriebsdaten.vmPartner)
        VM.OnDelete(args.Parameter)
    End Sub

    Private Sub btNew_Click(sender As Object, e As RoutedEventArgs) Handles btNew.Click
        Dim VM As Betriebsdaten.vmPartner = TryCast(Me.DataContext, Betriebsdaten.vmPartner)
        ' No item is passed, and True asks for a new partner.
        VM.OnEdit(Nothing, True)
    End Sub
End Class
