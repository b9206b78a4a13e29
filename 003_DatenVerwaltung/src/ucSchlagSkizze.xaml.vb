Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Datenmodel.GrundDaten.GeoDaten

Public Class ucSchlagSkizze

    Public Sub OnItemRemove(ByVal sender As Object, ByVal args As ExecutedRoutedEventArgs)
        Dim vm As Skizzen.vmSchlag = TryCast(DataContext, Skizzen.vmSchlag)
        ' The parameter is late-bound, so it must expose a Schlag member.
        vm.Schlag = args.Parameter.Schlag
        vm.OnSchlagSkizzeRemove()
    End Sub

    Public Sub OnSatzSkizzeRemove(ByVal sender As Object, ByVal args As ExecutedRoutedEventArgs)
        Dim vm As Skizzen.vmSchlag = TryCast(DataContext, Skizzen.vmSchlag)
        ' Here the parameter itself is the Satz.
        vm.AktuellerSatz = args.Parameter
        vm.OnSatzSkizzeRemove()
    End Sub

    ''' <summary>
    ''' Only dragged sketches (GeoData) may be dropped on the set list.
    ''' </summary>
    Private Sub lstSatz_DragEnter(sender As Object, e As DragEventArgs) Handles lstSatz.DragEnter
        If Not e.Data.GetDataPresent(GetType(GeoData)) Then e.Effects = DragDropEffects.None
    End Sub

    ''' <summary>
    ''' A sketch dropped on a set is attached to that set; a drop beside the sets is refused.
    ''' </summary>
    Private Sub lstSatz_Drop(sender As Object, e As DragEventArgs) Handles lstSatz.Drop
        If Not e.Data.GetDataPresent(GetType(GeoData)) Then Exit Sub
        Dim Item = Skizzen.vmSkizzenZuordnen.FindAnchestor(Of ListBoxItem)(CType(e.OriginalSource, DependencyObject))
        Dim Satz = TryCast(Item?.Content, Skizzen.VmSatz)
        If Satz Is Nothing Then
            e.Effects = DragDropEffects.None
            Exit Sub
        End If
        Dim vm As Skizzen.vmSchlag = TryCast(DataContext, Skizzen.vmSchlag)
        vm.OnSatzSkizzeDrop(Satz, CType(e.Data.GetData(GetType(GeoData)), GeoData))
    End Sub
End Class
