''' <summary>
''' WPF window code-behind, visible to COM and demanding full trust, that owns one Printer instance
''' and declares handlers for activation, initialization and its print and settings buttons.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)>
<System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")>
Public Class MainWindow

    Private printer As New Printer

    Private Sub MainWindow_Activated(sender As Object, e As EventArgs) Handles Me.Activated

    End Sub

    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized


    End Sub

    Private Sub PrintButton_Click(sender As Object, e As RoutedEventArgs) Handles PrintButton.Click

    End Sub


    Private Sub Settings_Click(sender As Object, e As RoutedEventArgs) Handles Settings.Click

    End Sub

End Class
