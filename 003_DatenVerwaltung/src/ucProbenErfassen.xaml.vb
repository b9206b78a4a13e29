' Code-behind for a sample-entry view that turns double-clicks, routed commands, buttons and
' context-menu clicks into calls on the vmProbenErfassen held in DataContext. OnProbeEdit gets
' False to edit the current sample and True from the new button.
Imports Datenmodel.GrundDaten.BodenProben
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class ucProbenErfassen

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub DoppelClick()
        Dim viewModel = TryCast(Me.DataContext, Boden.vmProbenErfassen)
        viewModel.OnProbeEdit(False)
    End Sub

    ''' <summary>
    ''' The command parameter becomes the current sample before editing starts, so the edit applies
    ''' to the row that raised the command.
    ''' </summary>
    Public Sub OnItemEdit(sender As Object, args As ExecutedRoutedEventArgs)
        Dim viewModel = TryCast(Me.DataContext, Boden.vmProbenErfassen)
        viewModel.AktuelleProbe = TryCast(args.Parameter, BUWert)
        viewModel.OnProbeEdit(False)
    End Sub

    Public Sub OnItemDelete(sender As Object, args As ExecutedRoutedEventArgs)
        Dim viewModel = TryCast(Me.DataContext, Boden.vmProbenErfassen)
        viewModel.OnProbeDelete()
    End Sub

    Private Sub btNew_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btNew.Click
        Dim viewModel = TryCast(Me.DataContext, Boden.vmProbenErfassen)
        viewModel.OnProbeEdit(True)
    End Sub

    Private Sub btImport_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btImport.Click
        Dim viewModel = TryCast(Me.DataContext, Boden.vmProbenErfassen)
        viewModel.OnImport()
    End Sub

    ''' <summary>
    ''' The edit entry shows only when exactly one row is selected, since editing works on a single
    ''' sample; with zero or several rows it collapses.
    ''' </summary>
    Private Sub lstProben_ContextMenuOpening(sender As Object, e As ContextMenuEventArgs) Handles lstProben.ContextMenuOpening

        If Me.lstProben.SelectedItems.Count = 1 Then
            Me.cmuEdit.Visibility = Windows.Visibility.Visible
        Else
            Me.cmuEdit.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    Private Sub cmuEdit_Click(sender As Object, e As Windows.RoutedEventArgs) Handles cmuEdit.Click
        Dim viewModel = TryCast(Me.DataContext, Boden.vmProbenErfassen)
        viewModel.OnProbeEdit(False)
    End Sub

    ''' <summary>
    ''' All selected rows are gathered and passed in one call; for example, three selected rows give
    ''' a list of three.
    ''' </summary>
    Private Sub cmuAusblenden_Click(sender As Object, e As Windows.RoutedEventArgs) Handles cmuAusblenden.Click
        Dim Proben As New List(Of BUWert)
        For Each itm In Me.lstProben.SelectedItems
            Proben.Add(CType(itm, BUWert))
        Next

        Dim viewmodel = TryCast(Me.DataContext, Boden.vmProbenErfassen)
        viewmodel.OnProbeSammelDelete(Proben)

    End Sub
End Class
