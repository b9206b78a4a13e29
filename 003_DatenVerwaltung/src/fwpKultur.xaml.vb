' Code-behind for a modal WPF dialog that edits one crop, with a VMKultur as its data context. OK
' and Cancel set DialogResult, which closes the dialog and gives the result to the caller of
' ShowDialog. The other buttons hand the work to the view model or to its Parent, or they open a
' child dialog.
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports DatenVerwaltung.Kultur
''' <summary>
''' Interaktionslogik für fwpKultur.xaml
''' </summary>
Public Class fwpKultur
    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Me.DialogResult = True
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Me.DialogResult = False
    End Sub

    Private Sub btKulturgruppen_Click(sender As Object, e As RoutedEventArgs) Handles btKulturgruppen.Click
        ' TryCast returns Nothing when the data context is not a VMKultur, and the call on the
        ' next line then throws a NullReferenceException.
        Dim VwKO = TryCast(Me.DataContext, VMKultur)
        VwKO.Parent.ShowKulturgruppen()
    End Sub
    Private Sub btRemove_Click(sender As Object, e As RoutedEventArgs) Handles btRemove.Click
        Dim VwKO = TryCast(Me.DataContext, VMKultur)
        VwKO.OnParentRemove()
    End Sub

    Private Sub btVerpackungen_Click(sender As Object, e As RoutedEventArgs) Handles btVerpackungen.Click
        ' The packaging choice; its Bearbeiten button opens the packaging list (OnEditVerpackungen).
        Dim f As New fwpVerpackungWahl With {.DataContext = Me.DataContext, .Owner = Me}
        f.ShowDialog()
    End Sub

End Class
