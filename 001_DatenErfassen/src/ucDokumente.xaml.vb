Imports System.Windows

''' <summary>
''' Document list with a PDF preview. It hands itself to its vmDokumente, which sets the preview's
''' Source when a document is chosen.
''' </summary>
Public Class ucDokumente

    Private Sub ucDokumente_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        Dim vm = TryCast(DataContext, VmDokumente)
        If vm IsNot Nothing Then vm.UControl = Me
    End Sub

    Private Sub lstDokumente_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs) Handles lstDokumente.MouseDoubleClick
        TryCast(DataContext, VmDokumente)?.OnDoppelKlick()
    End Sub
End Class
