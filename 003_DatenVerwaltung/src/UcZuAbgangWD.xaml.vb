' Passes this control's commands and buttons to the BiogasAnlagenVW in its DataContext. The edit,
' delete and print handlers first store the command parameter in AktuelleBewegung and then call
' the matching method. That method takes no item argument, so it acts on whatever AktuelleBewegung
' holds. DoppelClick skips the store step and edits the movement already held there. The two
' buttons start a new outflow and a new inflow.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class ucZuAbgangWD
    Public Sub DoppelClick()
        Dim Daten As DatenVerwaltung.Biogas.BiogasAnlagenVW = TryCast(DataContext, Biogas.BiogasAnlagenVW)
        ' No parameter is stored here, so the edit applies to the current AktuelleBewegung.
        Daten.OnItemEdit(False)
    End Sub
    Public Sub OnItemEdit(sender As Object, args As Input.ExecutedRoutedEventArgs)
        Dim Daten As DatenVerwaltung.Biogas.BiogasAnlagenVW = TryCast(DataContext, Biogas.BiogasAnlagenVW)
        ' Must come before OnItemEdit, which reads the movement from AktuelleBewegung.
        Daten.AktuelleBewegung = args.Parameter
        Daten.OnItemEdit(False)
        Exit Sub
    End Sub
    Public Sub OnItemDelete(sender As Object, args As Input.ExecutedRoutedEventArgs)
        Dim Daten As DatenVerwaltung.Biogas.BiogasAnlagenVW = TryCast(DataContext, Biogas.BiogasAnlagenVW)
        ' Sets the movement that OnItemDelete will remove.
        Daten.AktuelleBewegung = args.Parameter
        Daten.OnItemDelete()
        Exit Sub
    End Sub
    Public Sub OnItemPrint(sender As Object, args As Input.ExecutedRoutedEventArgs)
        Dim Daten As DatenVerwaltung.Biogas.BiogasAnlagenVW = TryCast(DataContext, Biogas.BiogasAnlagenVW)
        Daten.AktuelleBewegung = args.Parameter
        Daten.OnItemPrint()
        Exit Sub
    End Sub

    Private Sub btNeuAb_Click(sender As Object, e As RoutedEventArgs) Handles btNeuAb.Click
        Dim Daten As DatenVerwaltung.Biogas.BiogasAnlagenVW = TryCast(DataContext, Biogas.BiogasAnlagenVW)
        Daten.NeuAbgabe()
        Exit Sub
    End Sub

    Private Sub btNeuZu_Click(sender As Object, e As RoutedEventArgs) Handles btNeuZu.Click
        Dim Daten As DatenVerwaltung.Biogas.BiogasAnlagenVW = TryCast(DataContext, Biogas.BiogasAnlagenVW)
        Daten.NeuAufnahme()
        Exit Sub


    End Sub
End Class
