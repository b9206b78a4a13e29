' Routes the control's commands and buttons to the VMBetriebsmittelMaster found in DataContext,
' passing each command's Parameter through unchanged.
Imports System.Windows

''' <summary>
''' Interaktionslogik für ucBetriebsmittel.xaml
''' </summary>
Partial Public Class ucBetriebsmittel
    Private Sub OnItemEdit(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Dim VM As DatenVerwaltung.Betriebsmittel.VMBetriebsmittelMaster = TryCast(DataContext, Betriebsmittel.VMBetriebsmittelMaster)
        ' Edits an existing stock entry identified by the command parameter, with both flags
        ' False.
        VM.OnBestandEdit(e.Parameter, False, False)
    End Sub

    Private Sub OnItemDelete(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Dim VM As DatenVerwaltung.Betriebsmittel.VMBetriebsmittelMaster = TryCast(DataContext, Betriebsmittel.VMBetriebsmittelMaster)
        VM.OnBestandDelete(e.Parameter)
    End Sub

    Private Sub OnItemPrint(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Dim VM As DatenVerwaltung.Betriebsmittel.VMBetriebsmittelMaster = TryCast(DataContext, Betriebsmittel.VMBetriebsmittelMaster)
        VM.OnBelegPrint(e.Parameter)
    End Sub

    Private Sub btNeuAbgabe_Click(sender As Object, e As RoutedEventArgs) Handles btNeuAbgabe.Click
        Dim VM As DatenVerwaltung.Betriebsmittel.VMBetriebsmittelMaster = TryCast(DataContext, Betriebsmittel.VMBetriebsmittelMaster)
        VM.OnAbgang()
    End Sub

    ''' <summary>
    ''' Although named btNew_Click, this handles btNeuZugang. It opens a new entry with no parameter
    ''' and both flags True.
    ''' </summary>
    Private Sub btNew_Click(sender As Object, e As RoutedEventArgs) Handles btNeuZugang.Click
        Dim VM As DatenVerwaltung.Betriebsmittel.VMBetriebsmittelMaster = TryCast(DataContext, Betriebsmittel.VMBetriebsmittelMaster)
        VM.OnBestandEdit(Nothing, True, True)
    End Sub

    ''' <summary>
    ''' This handler has no Handles clause, so its hookup lies in the markup. It calls OnItemEdit
    ''' with no Id and Neu True, which in ZwischenfruchtVW creates a new element.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Dim VM As DatenVerwaltung.Betriebsmittel.VMBetriebsmittelMaster = TryCast(DataContext, Betriebsmittel.VMBetriebsmittelMaster)
        VM.OnItemEdit(Nothing, True)
    End Sub
End Class
