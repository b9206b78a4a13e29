''' <summary>
''' Code-behind that only builds the control's XAML content.
''' </summary>
Public Class ucZFinfo

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
