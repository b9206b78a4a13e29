Imports Xunit
Imports Datenmodel.GrundDaten

''' <summary>
''' The geometry a sketch is captured with: its area in hectares and whether a point lies
''' inside it.
''' </summary>
Public Class GeoDatenTests

    <Fact>
    Public Sub Skizze_gibt_ihre_Flaeche_in_Hektar_und_erkennt_Punkte_darin()
        ' 0.001° × 0.001° at 50° north: 71.7 m × 111.2 m, about 0.797 ha.
        Dim g As New GeoDaten.GeoData(Nothing) With {.GData = "9.000,50.000 9.001,50.000 9.001,50.001 9.000,50.001 9.000,50.000"}
        Assert.InRange(g.Flaeche, 0.785, 0.805)
        Assert.Equal(GeoDaten.PolygonZeichenrichtung.GegenUhrzeiger, g.Drehrichtung)
        Assert.True(g.PointInArea(New Punkt(9.0005, 50.0005)))
        Assert.False(g.PointInArea(New Punkt(9.002, 50.0005)))
    End Sub

End Class
