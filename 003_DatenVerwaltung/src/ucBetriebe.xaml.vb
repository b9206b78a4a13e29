' List control for farms. Double-click, the edit and delete commands and the New button all go to
' the BetriebeVW in DataContext. The first argument of OnBetriebEdit tells a new farm from an
' edit, and the second carries the command's item. A DataContext of any other type makes TryCast
' return Nothing, and the call then throws.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Datenmodel.GlobalTools

Public Class ucBetriebe


    Public Sub DoppelClick()
        Dim VM As Betriebsdaten.BetriebeVW = TryCast(Me.DataContext, Betriebsdaten.BetriebeVW)
        ' A double-click passes no item, unlike OnItemEdit, which passes args.Parameter.
        VM.OnBetriebEdit(False, Nothing)

    End Sub
    Public Sub OnItemEdit(sender As Object, args As System.Windows.Input.ExecutedRoutedEventArgs)

        Dim VM As Betriebsdaten.BetriebeVW = TryCast(Me.DataContext, Betriebsdaten.BetriebeVW)
        VM.OnBetriebEdit(False, args.Parameter)
    End Sub
    Public Sub OnItemDelete(sender As Object, args As System.Windows.Input.ExecutedRoutedEventArgs)

        Dim VM As Betriebsdaten.BetriebeVW = TryCast(Me.DataContext, Betriebsdaten.BetriebeVW)
        VM.OnBetriebDelete(args.Parameter)

    End Sub

    Private Sub btNew_Click(sender As Object, e As RoutedEventArgs) Handles btNew.Click
        Dim VM As Betriebsdaten.BetriebeVW = TryCast(Me.DataContext, Betriebsdaten.BetriebeVW)
        ' Passes True with no item, which marks a new farm.
        VM.OnBetriebEdit(True, Nothing)
    End Sub

    Private Sub ucBetriebe_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        Dim L = Me.DataContext

    End Sub
End Class
