Imports ImExport.Export
Imports ImExport.Invekos
Imports Datenmodell
Imports NetTopologySuite.Features
Imports NetTopologySuite.Geometries

''' <summary>
''' Fields in and out: the subsidy application's shape file recognised by its dBASE columns, and the
''' KML export of field outlines.
''' </summary>
Public Class FlaechenTests
    Inherits DatenbankTest

    Public Sub New(fixture As DatenbankFixture)
        MyBase.New(fixture)
    End Sub

    ''' <summary>
    ''' Writes a one-feature shapefile to the temp folder whose dBASE table has exactly the given
    ''' columns. The first column holds the number 1 and the rest hold "x", so only the column names
    ''' tell the formats apart.
    ''' </summary>
    Private Shared Function ShapeDatei(ParamArray spalten() As String) As String
        Dim pfad = IO.Path.Combine(IO.Path.GetTempPath(), "antrag_" & Guid.NewGuid.ToString("N") & ".shp")
        Dim werte As New AttributesTable
        For i = 0 To spalten.Length - 1
            werte.Add(spalten(i), If(i = 0, CObj(1), CObj("x")))
        Next
        ' A closed ring: the last point repeats the first.
        Dim fl = New GeometryFactory().CreatePolygon({New Coordinate(0, 0), New Coordinate(0, 1), New Coordinate(1, 1), New Coordinate(0, 0)})
        NetTopologySuite.IO.Esri.Shapefile.WriteAllFeatures({New Feature(fl, werte)}, pfad)
        Return pfad
    End Function

    <Fact>
    Public Sub Antragsdaten_an_den_dBASE_Spalten_erkannt()
        Dim leser As New InvekosReader
        Dim nds = ShapeDatei("OBJEKT_ID", "REG_NR", "FLIK", "JAHR", "SCHLAG_NR", "NAME")
        Assert.Equal(ShapeTyps.Niedersachsen, leser.DateiErkennen(nds))
        Dim rlp = ShapeDatei("id", "jahr", "btnr", "slnr", "suna")
        Assert.Equal(ShapeTyps.RheinlandPfalz, leser.DateiErkennen(rlp))
        ' One column only: the plain outline file.
        Assert.Equal(ShapeTyps.Einfach, leser.DateiErkennen(ShapeDatei("ID")))
    End Sub

    ''' <summary>
    ''' The assignment is built in memory only. The field gets GeoDaten only when an outline text is
    ''' given.
    ''' </summary>
    Private Function Zuordnung(name As String, nr As Integer, gdata As String) As Buchen.BuchungsZuordnung
        Dim s = f.NeuerSchlag(name, nr)
        If gdata IsNot Nothing Then s.GeoDaten = New GrundDaten.GeoDaten.GeoData(f.Daten.Grunddaten.GeoDaten) With {.GData = gdata}
        Return New Buchen.BuchungsZuordnung(f.Daten.Buchungen.BuchungsZuordnungen) With {.Schlag = s}
    End Function

    <Fact>
    Public Sub KML_mit_Punkt_und_Umriss_je_Schlag_mit_Geometrie()
        Dim export As New SchlagToKML
        Dim ohne = Zuordnung("Ohne Umriss", 41, Nothing)
        ' A list whose only field has no outline gives Nothing, not an empty document.
        Assert.Null(export.KMLText(New List(Of Buchen.BuchungsZuordnung) From {ohne}))

        Dim mit = Zuordnung("Hofkoppel", 42, "13.1,52.4,0 13.2,52.4,0 13.2,52.5,0 13.1,52.4,0")
        ' The field without an outline is skipped, and the one with an outline yields two
        ' placemarks.
        Dim kml = XDocument.Parse(export.KMLText(New List(Of Buchen.BuchungsZuordnung) From {ohne, mit}))
        Dim ns As XNamespace = "http://www.opengis.net/kml/2.2"
        Dim marken = kml.Descendants(ns + "Placemark").ToList
        Assert.Equal(2, marken.Count)
        Assert.Equal("Hofkoppel", marken(0).Element(ns + "name").Value)
        ' The first placemark is a point at the outline's first coordinate.
        Assert.Equal("13.1,52.4,0", marken(0).Descendants(ns + "coordinates").Single.Value)
        ' The icon style is chosen by the field number.
        Assert.Equal("#iconNr42", marken(0).Element(ns + "styleUrl").Value)
        ' The outline's description starts with number, name and area, using a decimal comma.
        Assert.StartsWith("42 (Hofkoppel), 2,5", marken(1).Element(ns + "description").Value)
        Assert.Equal("13.1,52.4,0 13.2,52.4,0 13.2,52.5,0 13.1,52.4,0", marken(1).Descendants(ns + "coordinates").Single.Value.Trim)
    End Sub
End Class
