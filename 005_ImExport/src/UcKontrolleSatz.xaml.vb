' Forwards the edit command run on this row control to OnEdit of the row's VmSatzKoWerte data
' context.
Imports System.Windows.Input
Public Class ucKontrolleSatz

    Public Sub OnItemEdit(sender As Object, args As ExecutedRoutedEventArgs)


        Dim Zeilendaten As VmSatzKoWerte = TryCast(DataContext, VmSatzKoWerte)
        Zeilendaten.OnEdit()

    End Sub


End Class
