' Forwards the list's edit and delete commands to the MineralDüngerVW in DataContext. Edit passes
' the command parameter as the Id, while delete acts on the view model's current selection and
' ignores the parameter.
Imports System.Windows
Imports Datenmodel.Betriebsmittel

''' <summary>
''' Interaktionslogik für ucMineraldünger.xaml
''' </summary>
Public Class ucMineraldünger

    Private Sub OnItemEdit(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Dim VM As Betriebsmittel.MineralDüngerVW = TryCast(DataContext, Betriebsmittel.MineralDüngerVW)
        VM.OnItemEdit(e.Parameter, False)
    End Sub

    Private Sub OnItemDelete(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Dim VM As Betriebsmittel.MineralDüngerVW = TryCast(DataContext, Betriebsmittel.MineralDüngerVW)
        VM.OnMittelDelete()
    End Sub
End Class
