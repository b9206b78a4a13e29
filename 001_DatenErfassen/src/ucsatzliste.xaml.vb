' Code-behind that forwards list buttons, context-menu opening and a context command to the
' SchlagBuchungen model taken from DataContext. Every handler casts DataContext anew and then uses
' the result directly, so it expects a SchlagBuchungen to be set before any event arrives.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Datenmodel
Public Class ucSatzliste

    Public Sub OnContexMenuSatzEvent(ByVal sender As Object, ByVal arg As ExecutedRoutedEventArgs)
        Dim vModel As SchlagBuchungen = TryCast(Me.DataContext, SchlagBuchungen)
        vModel.OnContextSatz(arg.Parameter)
    End Sub


    Private Sub btNeuSatz_Click(sender As Object, e As RoutedEventArgs) Handles btNeuerSatz.Click
        Dim vModel As SchlagBuchungen = TryCast(Me.DataContext, SchlagBuchungen)
        ' AndAlso stops early, so the Hauptkultur chain is read only when NeuerSatzAlsBE is on.
        ' For example, setting on, category key "G", Dauerkultur False goes to OnNeuSatzAnbau, and
        ' anything else opens an empty edit.
        If vModel.DModell.AktuelleSettings.NeuerSatzAlsBE = True AndAlso vModel.AktuellerSchlag.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "G" AndAlso vModel.AktuellerSchlag.Hauptkultur.Dauerkultur = False Then
            vModel.OnNeuSatzAnbau(vModel.AktuellerSchlag)
        Else
            vModel.OnSatzEdit(True, vModel.AktuellerSchlag)
        End If
    End Sub

    Private Sub lstSatz_ContextMenuOpening(sender As Object, e As ContextMenuEventArgs) Handles lstSatz.ContextMenuOpening
        Dim vModel As SchlagBuchungen = TryCast(Me.DataContext, SchlagBuchungen)
        ' Marking the event handled stops the menu from opening when there is no current record or
        ' it has no Id.
        If vModel.AktuellerSatz Is Nothing OrElse vModel.AktuellerSatz.Id Is Nothing Then
            e.Handled = True
        End If
        ' The delete entry is shown only for a record marked Löschbar.
        If Not vModel.AktuellerSatz Is Nothing AndAlso vModel.AktuellerSatz.Löschbar Then
            cmnuDelete.Visibility = Visibility.Visible
        Else
            cmnuDelete.Visibility = Visibility.Collapsed
        End If
    End Sub

    Private Sub btNeuSatzAnbau_Click(sender As Object, e As RoutedEventArgs) Handles btNeuSatzAnbau.Click
        Dim vModel As SchlagBuchungen = TryCast(Me.DataContext, SchlagBuchungen)
        vModel.OnNeuSatzAnbau(vModel.AktuellerSchlag)
    End Sub

    Private Sub btNeuSatzOhne_Click(sender As Object, e As RoutedEventArgs) Handles btNeuSatzOhne.Click
        Dim vModel As SchlagBuchungen = TryCast(Me.DataContext, SchlagBuchungen)
        vModel.OnSatzEdit(True, vModel.AktuellerSchlag)
    End Sub
End Class
