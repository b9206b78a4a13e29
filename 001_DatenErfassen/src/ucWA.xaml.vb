' Forwards user actions from the view to the view model held in DataContext. The edit and delete
' command handlers first copy the command parameter, an MdDetail, into vmWA.AktuellesMittel,
' because OnMDEdit(False) and OnMDDelete act on that property. The button handlers call vmWA
' methods directly.
Imports System.Windows.Controls
Imports Datenmodel

Public Class ucWA
    Public Sub OnItemEdit(sender As Object, args As Windows.Input.ExecutedRoutedEventArgs)
        Dim vm As vmWA = TryCast(Me.DataContext, vmWA)
        vm.AktuellesMittel = CType(args.Parameter, Buchen.MdDetail)
        vm.OnMDEdit(False)
    End Sub

    Public Sub OnItemDelete(sender As Object, args As Windows.Input.ExecutedRoutedEventArgs)
        Dim vm As vmWA = TryCast(Me.DataContext, vmWA)
        vm.AktuellesMittel = CType(args.Parameter, Buchen.MdDetail)
        vm.OnMDDelete()
    End Sub

    Private Sub btAdd_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btAdd.Click
        Dim vm As vmWA = TryCast(Me.DataContext, vmWA)
        vm.OnMDEdit(True)
    End Sub

    Private Sub btNewWasser_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btNewWasser.Click
        ' This handler casts DataContext only to the DetailMaster base type, since it needs
        ' nothing specific to vmWA to open data management for the Wassergabe area.
        Dim vm As DetailMaster = TryCast(Me.DataContext, DetailMaster)
        vm.OnDatenVerwalten(Buchen.BuchungsBereich.Wassergabe)
    End Sub

    Private Sub btVorlageErstellen_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btVorlageErstellen.Click
        Dim vm As vmWA = TryCast(Me.DataContext, vmWA)
        vm.OnVorlageErstellen()
    End Sub

    Private Sub btVorlageVerwenden_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btVorlageVerwenden.Click
        Dim vm As vmWA = TryCast(Me.DataContext, vmWA)
        vm.OnVorlageWaehlen()
    End Sub

End Class
