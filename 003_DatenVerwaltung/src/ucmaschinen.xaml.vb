' Code-behind that forwards command executions and the New button to the MaschinenVW held in
' DataContext. Edit passes the Guid from the command parameter with False, while New passes no id
' with True. If DataContext is not a MaschinenVW, TryCast yields Nothing and the call throws.
Imports System.Windows
Imports System.Windows.Input

Public Class ucMaschinen
    Public Sub OnMaschineEdit(sender As Object, args As ExecutedRoutedEventArgs)
        Dim VM As MaschinenVerwaltung.MaschinenVW = TryCast(DataContext, MaschinenVerwaltung.MaschinenVW)
        VM.OnMaschineEdit(CType(args.Parameter, Guid), False)
    End Sub
    Public Sub OnMaschineDelete(sender As Object, args As ExecutedRoutedEventArgs)
        Dim VM As MaschinenVerwaltung.MaschinenVW = TryCast(DataContext, MaschinenVerwaltung.MaschinenVW)
        ' Delete and Stilllegen pass nothing and leave the target to the view model.
        VM.OnMaschineDelete()
    End Sub
    Public Sub OnMaschineStillegen(sender As Object, args As ExecutedRoutedEventArgs)
        Dim VM As MaschinenVerwaltung.MaschinenVW = TryCast(DataContext, MaschinenVerwaltung.MaschinenVW)
        VM.OnMaschineStill()
    End Sub

    Private Sub btNew_Click(sender As Object, e As RoutedEventArgs) Handles btNew.Click
        Dim VM As MaschinenVerwaltung.MaschinenVW = TryCast(DataContext, MaschinenVerwaltung.MaschinenVW)
        VM.OnMaschineEdit(Nothing, True)
    End Sub
End Class
