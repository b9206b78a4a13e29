Imports ClosedXML.Excel
Imports ImExport.ExportExcel

''' <summary>
''' Reports written into their templates through CreateObject("Excel.Application") (the Excel
''' stand-in on ClosedXML): the workbook the user would see is read back cell by cell.
''' </summary>
Public Class ExcelTests
    Inherits DatenbankTest

    Private ReadOnly ausgabe As String = IO.Path.Combine(IO.Path.GetTempPath(), "excel_" & Guid.NewGuid.ToString("N"))

    Public Sub New(fixture As DatenbankFixture)
        MyBase.New(fixture)
        Excel.Application.Ausgabeordner = ausgabe
    End Sub

    ''' <summary>The first sheet of the one workbook shown.</summary>
    Private Function Ergebnis() As IXLWorksheet
        Dim datei = Assert.Single(IO.Directory.GetFiles(ausgabe))
        Return New XLWorkbook(datei).Worksheet(1)
    End Function

    <Fact>
    Public Sub Schlagliste_ab_Zeile_5()
        Dim a = f.NeuerSchlag("Oberfeld", 71)
        Dim b = f.NeuerSchlag("Unterfeld", 72)
        Dim fertig As ExportModus = -1
        Dim export As New ExportToExcel
        AddHandler export.AusgabeErfolgt, Sub(m) fertig = m

        export.ExportierenSync(ExportModus.SchlagListe, , New List(Of GrundDaten.Schlaege.Schlag) From {a, b})

        Assert.Equal(ExportModus.SchlagListe, fertig)
        Dim ws = Ergebnis()
        Assert.Equal("Tabelle1", ws.Name)
        Assert.Equal(71.0, ws.Cell("B5").GetDouble())
        Assert.Equal("Oberfeld", ws.Cell("D5").GetString())
        Assert.Equal(a.Hauptkultur.Name, ws.Cell("E5").GetString())
        Assert.Equal(2.5, ws.Cell("F5").GetDouble())
        Assert.Equal("Unterfeld", ws.Cell("D6").GetString())
        Assert.True(ws.Cell("D7").IsEmpty)
    End Sub

    <Fact>
    Public Sub Fehlende_Vorlage_meldet_den_Fehler_und_schliesst_die_Ausgabe_ab()
        Dim fehler As Exception = Nothing
        Dim meldung As EventHandler = Nothing
        Dim h As Daten.RaisErrorEventHandler = Sub(ex, wo, r) fehler = ex
        AddHandler f.Daten.RaisError, h
        Dim fertig As ExportModus = -1
        Dim export As New ExportToExcel
        AddHandler export.AusgabeErfolgt, Sub(m) fertig = m
        Dim vorher = Environment.CurrentDirectory
        Environment.CurrentDirectory = IO.Path.GetTempPath()
        Try
            export.ExportierenSync(ExportModus.MaschinenListe)
        Finally
            Environment.CurrentDirectory = vorher
            RemoveHandler f.Daten.RaisError, h
        End Try

        Assert.IsType(Of IO.FileNotFoundException)(fehler)
        Assert.Equal(ExportModus.MaschinenListe, fertig)
        Assert.False(IO.Directory.Exists(ausgabe))
    End Sub
End Class
