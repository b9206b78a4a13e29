Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class ucAnlagenDaten


    ''' <summary>
    ''' DataContext must be a VmAnlagendaten; otherwise the call throws.
    ''' </summary>
    Public Sub OnDelete(ByVal sender As Object, ByVal args As ExecutedRoutedEventArgs)
        Dim schlaege = TryCast(Me.DataContext, TorveTra.VmAnlagendaten)
        schlaege.OnSchlagDeleteSmartSpray()
    End Sub

End Class
