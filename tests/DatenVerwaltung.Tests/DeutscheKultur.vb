Imports System.Globalization
Imports Datenmodel
Imports Datenmodel.GrundDaten
Imports System.Threading

' The tests share the data model's single instance, whose first creation is not thread-safe.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program runs under a German culture; several rules read and write numbers as text in the
''' current culture.
''' </summary>
Public MustInherit Class DeutscheKultur
    Protected Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
    End Sub

    ''' <summary>The data model's instance with a field list and the current user's settings.</summary>
    Protected Shared Function DatenModell() As Daten
        Dim DModell = Daten.createInstance(False)
        If DModell.Grunddaten.Schlaege Is Nothing Then DModell.Grunddaten.Schlaege = New Schlaege(DModell)
        If Not DModell.HasAktuelleSettings Then
            DModell.Grunddaten.UserSettings = New UserSettings(DModell)
            Dim s As New UserSettings.UserSetting(DModell.Grunddaten.UserSettings) With {.Id = Guid.NewGuid, .Zuordnungen = Environment.UserName & ":" & Environment.MachineName}
            DModell.Grunddaten.UserSettings.SettingsListe.Add(s.Id.Value, s)
        End If
        Return DModell
    End Function
End Class
