Imports Xunit

''' <summary>
''' The current user's settings profile, picked by the "user:machine" assignments of the profiles.
''' </summary>
<Collection("MariaDB")>
Public Class ProfilTests
    Private ReadOnly f As DatenbankFixture

    Public Sub New(fixture As DatenbankFixture)
        f = fixture
    End Sub

    <Fact>
    Public Sub Ohne_passendes_Profil_und_ohne_Rueckfrage_bleibt_das_Profil_leer()
        Dim d = f.Daten
        ' Init after a move between stores runs again without a profile callback.
        d.ProgrammConfig.DatenBankStandort = DatenBankStandorte.AllesServer
        Assert.True(d.Init(Nothing, DatenbankFixture.Betrieb).Result)
        d.DiensteStoppen()

        Dim profile = d.Grunddaten.UserSettings.SettingsListe.Values.ToList
        Assert.NotEmpty(profile)
        Dim zuordnungen = profile.Select(Function(p) p.Zuordnungen).ToList
        Try
            For Each p In profile
                p.Zuordnungen = "jemand:anderswo"
            Next
            d.ReloadSettings()
            Assert.False(d.HasAktuelleSettings)
        Finally
            For i = 0 To profile.Count - 1
                profile(i).Zuordnungen = zuordnungen(i)
            Next
            Assert.True(f.Neustart())
        End Try
        Assert.True(d.HasAktuelleSettings)
    End Sub
End Class
