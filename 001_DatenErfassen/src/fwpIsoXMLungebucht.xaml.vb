''' <summary>
''' Interaction logic for fwpIsoXMLungebucht.xaml
''' </summary>
Public Class fwpIsoXMLungebucht
    ''' <summary>
    ''' OnBuchen takes no argument, so the clicked item is first set as AktuelleIsoXML, which
    ''' selects what gets booked.
    ''' </summary>
    Private Sub OnItemEdit(sender As Object, args As Input.ExecutedRoutedEventArgs)
        Dim vm As VmUngebuchteTSK = TryCast(Me.DataContext, VmUngebuchteTSK)
        vm.AktuelleIsoXML = args.Parameter
        vm.OnBuchen()
    End Sub
    ''' <summary>
    ''' Deletion follows the same order: the item is set via AktuelleIsoXML before OnDelete runs.
    ''' </summary>
    Private Sub OnItemDelete(sender As Object, args As Input.ExecutedRoutedEventArgs)
        Dim vm As VmUngebuchteTSK = TryCast(Me.DataContext, VmUngebuchteTSK)
        vm.AktuelleIsoXML = args.Parameter
        vm.OnDelete()
    End Sub
    Private Sub btClose_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btClose.Click
        Me.Visibility = Windows.Visibility.Collapsed
    End Sub
End Class
