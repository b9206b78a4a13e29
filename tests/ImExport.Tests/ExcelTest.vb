Imports ClosedXML.Excel

''' <summary>
''' Base of the report tests: the Excel stand-in saves each workbook shown into a folder of the
''' test's own, from where it is read back.
''' </summary>
Public MustInherit Class ExcelTest
    Inherits DatenbankTest

    Protected ReadOnly ausgabe As String = IO.Path.Combine(IO.Path.GetTempPath(), "excel_" & Guid.NewGuid.ToString("N"))

    Protected Sub New(fixture As DatenbankFixture)
        MyBase.New(fixture)
        Excel.Application.Ausgabeordner = ausgabe
    End Sub

    ''' <summary>The one workbook shown.</summary>
    Protected Function Mappe() As XLWorkbook
        Return New XLWorkbook(Assert.Single(IO.Directory.GetFiles(ausgabe)))
    End Function

    ''' <summary>The first sheet of the one workbook shown.</summary>
    Protected Function Ergebnis() As IXLWorksheet
        Return Mappe().Worksheet(1)
    End Function

    ''' <summary>The row of the one cell that holds the text.</summary>
    Protected Shared Function Zeile(ws As IXLWorksheet, text As String) As Integer
        Return ws.CellsUsed(Function(c) c.GetString() = text).Single.Address.RowNumber
    End Function
End Class
