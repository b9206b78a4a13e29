Imports DatenVerwaltung.MitarbeiterVerwaltung

''' <summary>
''' Service providers are filtered by their distance from the farm ("latitude,longitude" texts as
''' the geocoding returns them).
''' </summary>
Public Class DistanzTests
    Inherits DeutscheKultur

    <Fact>
    Public Sub EntfernungZwischenZweiPositionen()
        ' Freiburg to Stuttgart: about 131 km on the plane around 48.4° latitude.
        Dim km = Dienstleister.Entfernung("47.9990,7.8421", "48.7758,9.1829")
        Assert.InRange(km.Value, 128.0, 134.0)
        Assert.Equal(0.0, Dienstleister.Entfernung("48.1,9.0", "48.1,9.0").Value, 6)
        ' One degree of latitude is 111.3 km.
        Assert.Equal(111.3, Dienstleister.Entfernung("48,9", "49,9").Value, 6)
    End Sub

    <Fact>
    Public Sub FehlendeOderUnlesbarePositionGibtNichts()
        Assert.Null(Dienstleister.Entfernung("", "48.7,9.1"))
        Assert.Null(Dienstleister.Entfernung("47.9,7.8", Nothing))
        Assert.Null(Dienstleister.Entfernung("47.9", "48.7,9.1"))
    End Sub
End Class
