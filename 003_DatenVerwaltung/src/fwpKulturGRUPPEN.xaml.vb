' Code-behind for the crop-group list dialog, whose data context is a KulturenVW. The edit and
' delete command handlers pass the group id from the command parameter to the view model, and the
' New button starts the same edit path.
Imports System.Windows
Imports System.Windows.Input
Imports DatenVerwaltung.Kultur

''' <summary>
''' Interaktionslogik für fwpKulturGRUPPEN.xaml
''' </summary>
Public Class fwpKulturGRUPPEN
    Public Sub DoppelClick()

    End Sub
    Public Sub OnItemEdit(sender As Object, args As ExecutedRoutedEventArgs)
        Dim VwKO = TryCast(Me.DataContext, KulturenVW)
        ' The command parameter must be a Guid or Nothing, or CType throws an
        ' InvalidCastException.
        VwKO.OnKulturGruppeEdit(CType(args.Parameter, Guid?))
    End Sub
    Public Sub OnItemDelete(sender As Object, args As ExecutedRoutedEventArgs)
        Dim VwKO = TryCast(Me.DataContext, KulturenVW)
        VwKO.OnKulturGruppeDelete(CType(args.Parameter, Guid?))
    End Sub
    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Me.DialogResult = True
    End Sub
    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Me.DialogResult = False
    End Sub

    Private Sub btNeu_Click(sender As Object, e As RoutedEventArgs) Handles btNeu.Click
        Dim VwKO = TryCast(Me.DataContext, KulturenVW)
        ' Passing Nothing instead of an id asks the view model's edit routine to create a new
        ' group.
        VwKO.OnKulturGruppeEdit(Nothing)
    End Sub

End Class
