Imports System.Windows.Controls

Namespace TorveTra
    ''' <summary>
    ''' Entry of the sprayer cloud view: logs in with the client, loads the cloud data and matches it
    ''' with the current year's plots in VmAnlagendaten.
    ''' </summary>
    Public Class SmartSpryVerwaltung
        Public Property SSClient As New SmartSprayClient
        Public Property Anlagen As VmAnlagendaten

        Public Sub New()
            Anlagen = New VmAnlagendaten(Me)
        End Sub

        ''' <summary>
        ''' Loads the cloud data (False when the login or the loading fails) and then the plots; the
        ''' plots are listed either way.
        ''' </summary>
        Public Function Laden() As Boolean
            Dim ok = SSClient.DatenLaden()
            Anlagen.SSprayAnlagen = SSClient.SprühModell.AnlagenListe
            Anlagen.DatenLaden()
            Return ok
        End Function

        ''' <summary>Asks for the cloud login, loads and returns the view over the plots.</summary>
        Public Function GetControl() As UserControl
            SSClient.UserName = InputBox("Benutzername", "ProFlura - Smartspray")
            SSClient.PassWord = InputBox("Passwort", "ProFlura - Smartspray")
            Laden()
            Return New ucAnlagenDaten With {.DataContext = Anlagen}
        End Function
    End Class
End Namespace
