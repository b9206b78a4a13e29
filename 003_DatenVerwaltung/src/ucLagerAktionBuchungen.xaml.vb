''' <summary>
''' Code-behind that forwards edit commands, delete commands and double-clicks on stock action
''' bookings to the LagerVerwaltung in the DataContext. Edit and double-click both call
''' OnLagerAktionEdit.
''' </summary>
Public Class ucLagerAktionBuchungen

  Public Sub OnItemEdit(sender As Object, args As Windows.Input.ExecutedRoutedEventArgs)
    Dim LV = TryCast(Me.DataContext, LagerVerwaltung.LagerVerwaltung)
    LV.OnLagerAktionEdit()
  End Sub
  Public Sub OnItemDelete(sender As Object, args As Windows.Input.ExecutedRoutedEventArgs)
    Dim LV = TryCast(Me.DataContext, LagerVerwaltung.LagerVerwaltung)
    LV.OnLagerAktionLöschen()
  End Sub
  Public Sub DoppelClick()
    Dim LV = TryCast(Me.DataContext, LagerVerwaltung.LagerVerwaltung)
    LV.OnLagerAktionEdit()
  End Sub

End Class
