' Dialog code-behind: Close sets DialogResult to False, and routed commands pass their integer
' parameter to the PlanungMaster in DataContext.
Imports System.Windows
Imports System.Windows.Threading.Dispatcher
Imports Datenmodel.GrundDaten.Maschinen

Public Class fwpPlanungEdit
    Private Sub btClose_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btClose.Click
        Me.DialogResult = False
    End Sub

    Public Sub OnButtonClick(sender As Object, args As Input.ExecutedRoutedEventArgs)
        Dim VM = TryCast(DataContext, Planung.PlanungMaster)
        VM.OnButtonClick(CInt(args.Parameter))
    End Sub

End Class
