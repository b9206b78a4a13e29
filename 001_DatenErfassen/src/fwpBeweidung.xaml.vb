' Code-behind for a dialog that hands its item commands and Add button to the vmWeide view model
' in DataContext. Its OK and Cancel buttons close it with a True or False DialogResult. The edit
' and delete commands carry the clicked WeideDetail, which becomes AktuelleTierart before the view
' model acts.
Imports System.Windows
Imports System.Windows.Input
Public Class fwpBeweidung
    Public Sub OnItemEdit(ByVal sender As Object, ByVal args As ExecutedRoutedEventArgs)
        Dim view As vmWeide = TryCast(Me.DataContext, vmWeide)
        ' The command parameter must be a WeideDetail; it is stored first so OnTierEdit works on
        ' that row.
        view.AktuelleTierart = CType(args.Parameter, Datenmodel.Buchen.WeideDetail)
        view.OnTierEdit(False)
    End Sub
    Public Sub OnItemDelete(ByVal sender As Object, ByVal args As ExecutedRoutedEventArgs)
        Dim view As vmWeide = TryCast(Me.DataContext, vmWeide)
        view.AktuelleTierart = CType(args.Parameter, Datenmodel.Buchen.WeideDetail)
        view.OnTierDelete()
    End Sub
    Private Sub btOk_Click(sender As Object, e As RoutedEventArgs) Handles btOk.Click
        Me.DialogResult = True
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Me.DialogResult = False
    End Sub
    Private Sub btAdd_Click(sender As Object, e As RoutedEventArgs) Handles btAdd.Click
        Dim view As vmWeide = TryCast(Me.DataContext, vmWeide)
        ' Passes True, whereas OnItemEdit passes False after setting the current row.
        view.OnTierEdit(True)
    End Sub
End Class
