' Handles sketch assignment: routed commands and the import button go straight to the view model
' in DataContext, and the rest implements drag and drop. A drag starts from the sketch list or the
' import list and carries the GeoData bound to the pressed item. A drop onto lstSchlag attaches
' that GeoData to the entry under the pointer. StartPoint is shared: the preview mouse-down
' records it, and mouse-move measures against it to decide when a drag begins.
Imports Datenmodel.GrundDaten.GeoDaten
Imports DatenVerwaltung.Skizzen
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Public Class ucSkizzenZuordnen
    ''' <summary>
    ''' Window-relative position of the last press on either source list, (0,0) until the first
    ''' press.
    ''' </summary>
    Private StartPoint As New Point
    Public Sub OnItemAttache(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vm As Skizzen.vmSkizzenZuordnen = TryCast(Me.DataContext, Skizzen.vmSkizzenZuordnen)
        vm.OnAttach()
    End Sub
    Public Sub OnItemEdit(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vm As Skizzen.vmSkizzenZuordnen = TryCast(Me.DataContext, Skizzen.vmSkizzenZuordnen)
        vm.OnCreateSchlag(CType(args.Parameter, Guid))
    End Sub
    Public Sub OnItemEdit2(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vm As Skizzen.vmSkizzenZuordnen = TryCast(Me.DataContext, Skizzen.vmSkizzenZuordnen)
        vm.OnItemDetailEdit()
    End Sub
    Public Sub OnItemRemove(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vm As Skizzen.vmSkizzenZuordnen = TryCast(Me.DataContext, Skizzen.vmSkizzenZuordnen)
        vm.OnRemove()
    End Sub
    ''' <summary>
    ''' Calls the same view-model removal as OnItemRemove, so both commands act alike.
    ''' </summary>
    Public Sub OnSatzSkizzeRemove(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vm As Skizzen.vmSkizzenZuordnen = TryCast(Me.DataContext, Skizzen.vmSkizzenZuordnen)
        vm.OnRemove()
    End Sub

    Public Sub OnItemDelete(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vm As Skizzen.vmSkizzenZuordnen = TryCast(Me.DataContext, Skizzen.vmSkizzenZuordnen)
        vm.OnItemDelete()
    End Sub

    Private Sub btImport_Click(sender As Object, e As RoutedEventArgs) Handles btImport.Click
        Dim vm As Skizzen.vmSkizzenZuordnen = TryCast(Me.DataContext, Skizzen.vmSkizzenZuordnen)
        vm.OnImport()
    End Sub


    ''' <summary>
    ''' Shows no drop effect unless the payload holds GeoData and e.Source is the list itself.
    ''' </summary>
    Private Sub lstSchlag_DragEnter(sender As Object, e As DragEventArgs) Handles lstSchlag.DragEnter
        If (e.Data.GetDataPresent(GetType(GeoData)) <> True) OrElse sender IsNot e.Source Then
            e.Effects = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' The target is chosen from the element under the pointer: a VmSatz row attaches to its Parent
    ''' with the row passed along, otherwise the surrounding vmSchlag entry is used with no row.
    ''' </summary>
    Private Sub lstSchlag_Drop(sender As Object, e As DragEventArgs) Handles lstSchlag.Drop
        If e.Data.GetDataPresent(GetType(GeoData)) AndAlso sender Is e.Source Then
            Dim listBox = TryCast(sender, ListBox)
            ' Climbs the visual tree from the hit element to the nearest ListBoxItem.
            Dim listBoxItem = vmSkizzenZuordnen.FindAnchestor(Of ListBoxItem)(CType(e.OriginalSource, DependencyObject))
            If listBoxItem Is Nothing Then
                e.Effects = DragDropEffects.None
                Exit Sub
            End If
            Dim Item = TryCast(listBoxItem.Content, Skizzen.VmSatz)
            If Item IsNot Nothing Then
                Dim vm As Skizzen.vmSkizzenZuordnen = TryCast(Me.DataContext, Skizzen.vmSkizzenZuordnen)
                vm.OnAttachDragDrop(Item.Parent, CType(e.Data.GetData(GetType(GeoData)), GeoData), Item)
            Else
                ' If this container does not map to one of the list's vmSchlag items, for example
                ' a ListBoxItem of a nested list, the search moves one ListBoxItem further up and
                ' tries once more.
                Dim filaSchlagItem = TryCast(listBox.ItemContainerGenerator.ItemFromContainer(listBoxItem), Skizzen.vmSchlag)
                If filaSchlagItem Is Nothing Then
                    listBoxItem = vmSkizzenZuordnen.FindAnchestor(Of ListBoxItem)(VisualTreeHelper.GetParent(listBoxItem))
                    filaSchlagItem = TryCast(listBox.ItemContainerGenerator.ItemFromContainer(listBoxItem), Skizzen.vmSchlag)
                End If
                ' When no vmSchlag is found after that single retry, the drop does nothing.
                If filaSchlagItem IsNot Nothing Then
                    Dim vm As Skizzen.vmSkizzenZuordnen = TryCast(Me.DataContext, Skizzen.vmSkizzenZuordnen)
                    vm.OnAttachDragDrop(filaSchlagItem, CType(e.Data.GetData(GetType(GeoData)), GeoData), Nothing)
                End If
            End If
        End If
    End Sub

    Private Sub lstSkizzen_PreviewMouseDown(sender As Object, e As MouseButtonEventArgs) Handles lstSkizzen.PreviewMouseDown, lstImort.PreviewMouseDown
        ' Measured against the window (Nothing), matching the coordinates MouseMove compares.
        StartPoint = e.GetPosition(Nothing)
    End Sub
    Private Sub lstSkizzen_MouseMove(sender As Object, e As MouseEventArgs) Handles lstSkizzen.MouseMove, lstImort.MouseMove
        Dim mousePos = e.GetPosition(Nothing)
        Dim diff As Vector = StartPoint - mousePos
        ' A drag starts only with the left button down and movement beyond the system threshold on
        ' either axis. For example, with a threshold of 4, moving 5 pixels starts it and moving 3
        ' does not.
        If e.LeftButton = MouseButtonState.Pressed AndAlso (Math.Abs(diff.X) > SystemParameters.MinimumHorizontalDragDistance OrElse Math.Abs(diff.Y) > SystemParameters.MinimumVerticalDragDistance) Then
            Dim listBox = TryCast(sender, ListBox)
            Dim listBoxItem = vmSkizzenZuordnen.FindAnchestor(Of ListBoxItem)(CType(e.OriginalSource, DependencyObject))
            If listBoxItem Is Nothing Then
                Exit Sub
            End If
            ' The cast requires both source lists to hold GeoData, which is stored under the same
            ' type key that lstSchlag checks.
            Dim Item As GeoData = CType(listBox.ItemContainerGenerator.ItemFromContainer(listBoxItem), GeoData)
            If Item Is Nothing Then
                Exit Sub
            End If
            Dim dragData As New DataObject(GetType(GeoData), Item)
            ' DoDragDrop blocks until the drop completes or is cancelled, and it offers Move and
            ' Link.
            DragDrop.DoDragDrop(listBoxItem, dragData, DragDropEffects.Move Or DragDropEffects.Link)
        End If
    End Sub

End Class
