' Code-behind for a list of fields that hands commands and the current selection to the
' SchlagBuchungen view model in DataContext. Each DataContext change registers the ListBox with
' the new view model, and each selection change rebuilds the view model's selection state.
Imports System.Windows
Imports System.Windows.Controls
Imports Datenmodel
Imports System.Windows.Threading
Imports Datenmodel.GrundDaten.Schlaege

Public Class ucSchlagliste

    ''' <summary>
    ''' The command parameter is passed to the view model unchanged, so the XAML decides which field
    ''' it refers to.
    ''' </summary>
    Public Sub OnSchlagVerschieben(sender As Object, arg As System.Windows.Input.ExecutedRoutedEventArgs)
        Dim VM As SchlagBuchungen = TryCast(Me.DataContext, SchlagBuchungen)

        VM.OnSchlagVerschieben(arg.Parameter)
    End Sub

    Public Sub OnContexMEnuEvent(sender As Object, arg As System.Windows.Input.ExecutedRoutedEventArgs)
        Dim VM As SchlagBuchungen = TryCast(Me.DataContext, SchlagBuchungen)

        VM.OnContexMenu(arg.Parameter)

    End Sub

    ''' <summary>
    ''' Both view model lists are emptied on every change. GewaehlteSchlaege is refilled only when
    ''' more than one item is selected, so with a single selection it stays empty and MultiSelection
    ''' is False. GereihteSchläge is only cleared here.
    ''' </summary>
    Private Sub lstSchläge_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles lstSchläge.SelectionChanged
        Dim VM As SchlagBuchungen = TryCast(Me.DataContext, SchlagBuchungen)

        If VM IsNot Nothing Then
            VM.GewaehlteSchlaege.Clear()
            VM.GereihteSchläge.Clear()

            If lstSchläge.SelectedItems.Count > 1 Then
                For Each Itm In lstSchläge.SelectedItems
                    VM.GewaehlteSchlaege.Add(Itm)

                Next
                VM.MultiSelection = True
            Else
                VM.MultiSelection = False
            End If

        End If

    End Sub

    Private Sub ucSchlagliste_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        Dim VM As SchlagBuchungen = TryCast(Me.DataContext, SchlagBuchungen)

        If VM IsNot Nothing Then
            ' Hands the ListBox itself to the view model, and does so again each time another
            ' SchlagBuchungen becomes the DataContext.
            VM.OnListeAnmelden(lstSchläge)
        End If
    End Sub

    Private Sub lstSchläge_ContextMenuOpening(sender As Object, e As ContextMenuEventArgs) Handles lstSchläge.ContextMenuOpening

        ' Decided anew on every opening, so the entry follows the view model's current Aktiv
        ' value.
        cmuErstellen.IsEnabled = TryCast(Me.DataContext, SchlagBuchungen).Aktiv

    End Sub

End Class
