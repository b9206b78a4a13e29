' Forwards the edit command's parameter as a string to the BwKulturen view model in DataContext.
Imports System.Windows.Controls

Public Class ucBWKulturen
    Private Sub OnItemEdit(ByVal sender As Object, ByVal args As System.Windows.Input.ExecutedRoutedEventArgs)
        Dim myView As Kultur.BwKulturen = TryCast(DataContext, Kultur.BwKulturen)
        myView.OnItemEdit(CStr(args.Parameter))
    End Sub
End Class
