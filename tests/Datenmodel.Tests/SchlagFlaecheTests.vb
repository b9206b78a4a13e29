Imports Xunit
Imports Datenmodel.GrundDaten

''' <summary>
''' A field's area split into whole ar and the remainder in m², as the fertiliser reports use it.
''' </summary>
<Collection("MariaDB")>
Public Class SchlagFlaecheTests
    Private ReadOnly f As DatenbankFixture

    Public Sub New(fixture As DatenbankFixture)
        f = fixture
    End Sub

    <Fact>
    Public Sub Flaeche_mit_zwei_Nachkommastellen_hat_keinen_Rest_unter_einem_Ar()
        Dim s As New Schlaege.Schlag(f.Daten.Grunddaten.Schlaege) With {.Flaeche = 0.29}
        Assert.Equal(0.29, s.FlaecheAr)
        Assert.Equal(0, s.RestFlaechem2)

        s.Flaeche = 2.3456
        Assert.Equal(2.34, s.FlaecheAr)
        Assert.Equal(56, s.RestFlaechem2)
    End Sub
End Class
