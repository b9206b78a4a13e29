Imports System.Windows
Imports System.Windows.Input

Public Class ucMaschinen
    Public Sub OnMaschineEdit(sender As Object, args As ExecutedRoutedEventArgs)
        ' The DataContext must be a MaschinenVW. Otherwise TryCast yields Nothing here and in the
        ' handlers below.
        Dim tmp As MaschinenVerwaltung.MaschinenVW = TryCast(DataContext, MaschinenVerwaltung.MaschinenVW)
        ' The command parameter must be a boxed Guid for CType to succeed.
        tmp.OnMaschineEdit(CType(args.Parameter, Guid), False)
    End Sub
    Public Sub OnMaschineDelete(sender As Object, args As ExecutedRoutedEventArgs)
        Dim tmp As MaschinenVerwaltung.MaschinenVW = TryCast(DataContext, MaschinenVerwaltung.MaschinenVW)
        tmp.OnMaschineDelete()
    End Sub
    Public Sub OnMaschineStillegen(sender As Object, args As ExecutedRoutedEventArgs)
        Dim tmp As MaschinenVerwaltung.MaschinenVW = TryCast(DataContext, MaschinenVerwaltung.MaschinenVW)
        tmp.OnMaschineStill()
    End Sub

    Private Sub btNew_Click(sender As Object, e As RoutedEventArgs) Handles btNew.Click
        Dim tmp As MaschinenVerwaltung.MaschinenVW = TryCast(DataContext, MaschinenVerwaltung.MaschinenVW)
        ' Only the new-machine button passes True.
        tmp.OnMaschineEdit(Nothing, True)
    End Sub
End Class
