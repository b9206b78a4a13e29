' Code-behind that forwards the item-edit command and the archive-view close button to the
' LagerVerwaltung in the DataContext.
Imports System.Windows
Public Class ucLagerverwaltung
  ''' <summary>
  ''' The edit command starts a new usage through OnNeueNutzung.
  ''' </summary>
  Public Sub OnItemEdit(sender As Object, args As Windows.Input.ExecutedRoutedEventArgs)
    Dim LV = TryCast(Me.DataContext, LagerVerwaltung.LagerVerwaltung)
    LV.OnNeueNutzung()
  End Sub
  Private Sub btAltAnsichtClose_Click(sender As Object, e As RoutedEventArgs) Handles btAltAnsichtClose.Click
    Dim Lv = TryCast(Me.DataContext, DatenVerwaltung.LagerVerwaltung.LagerVerwaltung)
    Lv.OnCloseArchivansicht()
  End Sub
End Class
