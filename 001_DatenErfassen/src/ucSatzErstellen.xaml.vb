Imports System.Windows

Public Class ucSatzErstellen


    Private Sub ComboBox_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs)

    End Sub

    ''' <summary>
    ''' Runs on every DataContext change. It expects a VMBuchen with NeuerSatz set, and puts its
    ''' SkizzenTool into panControl.
    ''' </summary>
    Private Sub ucSatzErstellen_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        Dim VM As VMBuchen = TryCast(Me.DataContext, VMBuchen)
        Me.panControl.Children.Add(VM.NeuerSatz.SkizzenTool)
    End Sub
End Class
