Imports ImExport.ExportExcel

''' <summary>
''' The planting list for the quality-assurance register: a planting's centre under "lat"
''' (latitude) and "lng" (longitude).
''' </summary>
Public Class SymedexListeTests
    Inherits ExcelTest

    ''' <summary>
    ''' Saves a set with a rectangular outline on a new field, runs the register export
    ''' synchronously and reads the workbook back. Row 7 must head column N with lat and column O
    ''' with lng, and the field's row must hold the outline's centre there.
    ''' </summary>
    Public Sub New(fixture As DatenbankFixture)
        MyBase.New(fixture)
    End Sub

    <Fact>
    Public Sub Breite_unter_lat_und_Laenge_unter_lng()
        Dim schlag = f.NeuerSchlag("Hopfengarten", 91)
        Dim satz As New GrundDaten.Saetze.Satz(f.Daten.Grunddaten.SatzDaten) With {.Schlag = schlag, .Name = "Satz QS", .Kultur = schlag.Hauptkultur}
        satz.CreateNewId()
        ' Outline points are lon,lat,alt; the corners span 9.5 to 9.51 east and 48.7 to 48.71
        ' north.
        satz.GeoDaten = New GrundDaten.GeoDaten.GeoData(f.Daten.Grunddaten.GeoDaten) With {.GData = "9.5,48.7,0 9.51,48.7,0 9.51,48.71,0 9.5,48.71,0"}
        satz.GeoDaten.CreateNewId()
        f.Daten.Query(satz.Speichern(False, True), True)

        Call New ExportToExcel().ExportierenSync(ExportModus.SymedexAnbau)

        Dim ws = Mappe().Worksheet("Tabelle1")
        Assert.Equal("lat", ws.Cell("N7").GetString())
        Assert.Equal("lng", ws.Cell("O7").GetString())
        Dim z = ws.Column("C").CellsUsed(Function(c) c.GetString() = "Hopfengarten").Single.Address.RowNumber
        ' Centre of the rectangle: (48.7 + 48.71) / 2 = 48.705 and (9.5 + 9.51) / 2 = 9.505,
        ' compared to six decimals. The cells hold text, so they are parsed with the invariant
        ' culture.
        Assert.Equal(48.705, Double.Parse(ws.Cell(z, "N").GetString(), Globalization.CultureInfo.InvariantCulture), 6)
        Assert.Equal(9.505, Double.Parse(ws.Cell(z, "O").GetString(), Globalization.CultureInfo.InvariantCulture), 6)
    End Sub
End Class
