' Shows the SkizzenTool of the current VMBuchen's NeuerSatz inside panControl and replaces it
' whenever DataContext changes.
Imports System.Windows

Public Class ucSatzErstellen


    Private Sub ComboBox_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs)

    End Sub

    Private _SkizzenTool As UIElement

    Private Sub ucSatzErstellen_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        ' The old tool is removed first, so panControl holds at most one tool added here.
        If _SkizzenTool IsNot Nothing Then
            Me.panControl.Children.Remove(_SkizzenTool)
            _SkizzenTool = Nothing
        End If
        Dim VM As VMBuchen = TryCast(Me.DataContext, VMBuchen)
        ' Without a VMBuchen, panControl is left with no tool.
        If VM Is Nothing Then Return
        _SkizzenTool = VM.NeuerSatz.SkizzenTool
        Me.panControl.Children.Add(_SkizzenTool)
    End Sub
End Class
