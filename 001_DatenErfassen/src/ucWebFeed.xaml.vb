' Code-behind that only builds the control's XAML content.
Imports Microsoft.Web.WebView2.Core
Public Class ucWebFeed

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
