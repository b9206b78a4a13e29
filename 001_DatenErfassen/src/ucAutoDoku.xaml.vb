' Sends the auto-documentation list's commands and events to the VmAutoDoku in the DataContext,
' which does the actual work, mostly on its AktuelleSequenz. Selection changes keep the view
' model's multi-selection list in step with the list control, and the current sequence's booking
' status decides whether the context menu may open.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

''' <summary>
''' Interaction logic for ucAutoDoku.xaml
''' </summary>
Partial Public Class ucAutoDoku

    Public Sub OnItemEdit(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vm As VmAutoDoku = TryCast(Me.DataContext, VmAutoDoku)
        Dim Sequenz = vm.AktuelleSequenz
        If Sequenz IsNot Nothing Then
            ' Uses the Bereich of the sequence's Sammelbuchung; if there is none, the
            ' null-conditional passes Nothing to OnBuchen.
            vm.OnBuchen(Sequenz.Sammelbuchung?.Bereich)
        End If
    End Sub
    Public Sub OnTrennen(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vm As VmAutoDoku = TryCast(Me.DataContext, VmAutoDoku)
        vm.OnTrennen()
    End Sub
    Public Sub OnZuordnungDelete(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vm As VmAutoDoku = TryCast(Me.DataContext, VmAutoDoku)
        vm.OnZuordnungDelete(args.Parameter)
    End Sub
    Public Sub OnItemDelete(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vm As VmAutoDoku = TryCast(Me.DataContext, VmAutoDoku)
        ' Deletion goes through the context-menu path with the fixed event type
        ' SchlagEventTyp.Delete.
        vm.OnContexMenu(SchlagEventTyp.Delete)
    End Sub

    ''' <summary>
    ''' nur zum Test!! den gewählten Datensatz in die Zwischenablage legen - um irgendwo dann einen Entwicklerweise 
    ''' öffnen zu müssen und den Teststring zu bekommen!!!!!!!!!
    ''' </summary>
    Public Sub OnSenden(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vm As VmAutoDoku = TryCast(Me.DataContext, VmAutoDoku)
        ' The clipboard gets the parameter's ToString text, so its content depends on that
        ' object's ToString.
        Dim s = args.Parameter.ToString()
        Clipboard.SetText(s)
    End Sub
    ''' <summary>
    ''' ruft eine Zuordnung auf - das selbe wie rechte Maus Buchung mit Default vornehmen
    ''' </summary>
    Public Sub DoppelClick()
        Dim vm As VmAutoDoku = TryCast(Me.DataContext, VmAutoDoku)
        Dim sequenz = vm.AktuelleSequenz
        If sequenz IsNot Nothing Then
            ' Only bookings in status VorschlagAutodoku are opened by double click; other states are
            ' ignored.
            If sequenz.Sammelbuchung?.Status = Datenmodel.Buchen.BuchungsStatus.VorschlagAutodoku Then
                vm.OnBuchen(sequenz.Sammelbuchung?.Bereich)
            End If
        End If
    End Sub
    ''' <summary>
    ''' kann nun vom ViewModell aus den Event auslösen um eine Folgeform aufzurufen
    ''' </summary>
    Sub OnContexMEnuEvent(sender As Object, arg As ExecutedRoutedEventArgs)
        Dim vm As VmAutoDoku = TryCast(Me.DataContext, VmAutoDoku)
        ' Passes the menu item's command parameter on as the event type, the same path
        ' OnItemDelete uses with Delete.
        vm.OnContexMenu(arg.Parameter)
    End Sub

    Private Sub lstSequenzen_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles lstSequenzen.SelectionChanged
        Dim vm As VmAutoDoku = TryCast(Me.DataContext, VmAutoDoku)
        ' Two or more rows are copied into the view model in ascending Beginn order, whatever the
        ' click order; for example, picking 10:05 and then 09:40 gives 09:40, 10:05.
        If lstSequenzen.SelectedItems.Count > 1 Then
            vm.IstMultiWahl = True
            Dim Sequenzen As New List(Of Datenmodel.Buchen.TrackingSequenzen.TrackingSequenz)
            For Each Sequenz In From S As Datenmodel.Buchen.TrackingSequenzen.TrackingSequenz In lstSequenzen.SelectedItems Order By S.Beginn
                Sequenzen.Add(Sequenz)
            Next
            vm.WriteMultiListe(Sequenzen)
        Else
            ' With zero or one row selected, the flag is cleared and Nothing is passed instead of
            ' a list.
            vm.IstMultiWahl = False
            vm.WriteMultiListe(Nothing)
        End If
    End Sub


    Private Sub lstSequenzen_ContextMenuOpening(sender As Object, e As ContextMenuEventArgs) Handles lstSequenzen.ContextMenuOpening
        Dim vm As VmAutoDoku = TryCast(Me.DataContext, VmAutoDoku)
        ' Setting Handled on ContextMenuOpening stops the menu from opening.
        If vm Is Nothing OrElse vm.AktuelleSequenz Is Nothing Then
            e.Handled = True
            Return
        End If
        ' Suppresses the menu unless the status is one of the five Vorschlag states; a missing
        ' Sammelbuchung makes each comparison Nothing, the If then counts as false and the menu is
        ' not suppressed.
        If vm.AktuelleSequenz.Sammelbuchung?.Status <> Datenmodel.Buchen.BuchungsStatus.VorschlagAutodoku AndAlso vm.AktuelleSequenz.Sammelbuchung?.Status <> Datenmodel.Buchen.BuchungsStatus.VorschlagAutodouUnberechnet AndAlso
          vm.AktuelleSequenz.Sammelbuchung?.Status <> Datenmodel.Buchen.BuchungsStatus.VorschlagAutodokuUnberechnetAuftrag AndAlso
          vm.AktuelleSequenz.Sammelbuchung?.Status <> Datenmodel.Buchen.BuchungsStatus.VorschlagAutodokuLaeuft AndAlso vm.AktuelleSequenz.Sammelbuchung?.Status <> Datenmodel.Buchen.BuchungsStatus.VorschlagAutodokuAuftragLaeuft Then
            e.Handled = True
        End If
        ' Shows the Abschliessen entry only for sequences that are not yet abgeschlossen; this
        ' still runs when Handled was set above.
        If vm.AktuelleSequenz.abgeschlossen Then
            cmuAbschliessen.Visibility = Visibility.Collapsed
        Else
            cmuAbschliessen.Visibility = Visibility.Visible
        End If
        'kein RechtsKlickMenü, wenn nicht kapabel
    End Sub
    Private Sub btReset_Click(sender As Object, e As RoutedEventArgs) Handles btReset.Click
        Dim vm As VmAutoDoku = TryCast(DataContext, VmAutoDoku)
        vm.OnSpurReset()
    End Sub
End Class
