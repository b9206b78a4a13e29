' Code-behind for a WPF user control whose print button passes the print request to its
' vmPachtvertrag data context.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports ImExport.ExportExcel

Public Class ucPachtvertrag
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub btPrint_Click(sender As Object, e As RoutedEventArgs) Handles btPrint.Click
        Dim vm As vmPachtvertrag = TryCast(DataContext, vmPachtvertrag)
        vm.OnPrint()
    End Sub
End Class
