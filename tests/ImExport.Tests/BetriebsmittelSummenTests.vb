Imports ImExport.ExportExcel

''' <summary>
''' Supplies used on the fields chosen in the field menu: the export the menu starts with the
''' chosen fields, read back from the Excel stand-in's workbook.
''' </summary>
Public Class BetriebsmittelSummenTests
    Inherits ExcelTest

    Public Sub New(fixture As DatenbankFixture)
        MyBase.New(fixture)
    End Sub

    ''' <summary>A booked fertilising of the supply on the fields, held in the fields as loaded.</summary>
    Private Sub Duengung(mittel As Datenmodel.Betriebsmittel.MineralDuenger, menge As Double, ParamArray schlaege As GrundDaten.Schlaege.Schlag())
        Dim sb As New Buchen.Sammelbuchung(f.Daten.Buchungen.Sammelbuchungen, Buchen.BuchungsBereich.Mineraldüngung)
        sb.CreateNewId()
        sb.Details.Add(New Buchen.MdDetail(Nothing) With {.Mittel = mittel, .Menge = menge})
        For Each s In schlaege
            Dim z As New Buchen.BuchungsZuordnung(f.Daten.Buchungen.BuchungsZuordnungen) With {.Schlag = s, .Sammelbuchung = sb, .Datum = New Date(Now.Year, 3, 20)}
            z.CreateNewId()
            sb.Zuordnungen.Add(z)
            s.BuchungsZuordnungen.Add(z.Id.Value, z)
        Next
    End Sub

    <Fact>
    Public Sub Betriebsmitteleinsatz_nur_der_gewaehlten_Schlaege()
        Dim kg = f.Daten.Stammdaten.DosierEH.getEinheit("kg")
        Dim kas As New Datenmodel.Betriebsmittel.MineralDuenger(Nothing) With {.Name = "KAS gewählt", .DosierEH = kg}
        Dim kalk As New Datenmodel.Betriebsmittel.MineralDuenger(Nothing) With {.Name = "Kalk geteilt", .DosierEH = kg}
        Dim a = f.NeuerSchlag("Kamp", 81)
        Dim b = f.NeuerSchlag("Breite", 82)
        ' One booking on both chosen fields counts once; one shared with an unchosen field counts the chosen share.
        Duengung(kas, 100, a, b)
        Duengung(kalk, 40, a, f.NeuerSchlag("Anger", 83))
        Dim export As New ExportToExcel
        Dim fertig As New Threading.ManualResetEventSlim
        AddHandler export.AusgabeErfolgt, Sub(m) fertig.Set()

        ' As MenuAusgabeHandler hands on the field menu's chosen fields.
        export.Exportieren(ExportModus.Mittel, New ZeitModell With {.Umfang = ExportUmfang.AktuellesMittel},
                           New List(Of GrundDaten.Schlaege.Schlag) From {a, b})

        Assert.True(fertig.Wait(30000))
        Dim ws = Ergebnis()
        ' 100 kg/ha on the two fields of 2.5 ha each.
        Assert.Equal(500.0, ws.Cell(Zeile(ws, "KAS gewählt"), "F").GetDouble(), 6)
        ' 40 kg/ha on the chosen field's 2.5 ha, not on the unchosen field's.
        Assert.Equal(100.0, ws.Cell(Zeile(ws, "Kalk geteilt"), "F").GetDouble(), 6)
    End Sub
End Class
