' Code-behind for the dialog that edits a single crop group. OK and Cancel set DialogResult, and
' the hyperlink opens a fixed PDF document in the default browser.
Imports System.Windows
Imports System.Windows.Navigation

''' <summary>
''' Interaktionslogik für fwpKulturGruppe.xaml
''' </summary>
Public Class fwpKulturGruppe
    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Me.DialogResult = True
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Me.DialogResult = False
    End Sub

    Private Sub hylBVL_RequestNavigate(sender As Object, e As RequestNavigateEventArgs) Handles hylBVL.RequestNavigate
        ' The hyperlink's own NavigateUri is ignored, so this hard-coded address is always opened.
        ' UseShellExecute must be True so the shell hands the URL to the default handler.
        Dim psi As ProcessStartInfo = New ProcessStartInfo With {
            .FileName = "https://www.bvl.bund.de/SharedDocs/Downloads/04_Pflanzenschutzmittel/psm_kulturen.pdf?__blob=publicationFile&v=8",
            .UseShellExecute = True
        }
        Process.Start(psi)
    End Sub
End Class
