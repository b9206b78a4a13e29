Imports Datenmodel
Imports Datenmodel.SharedTypes.DungJahr

Public Class OrgDungJahrTests
    Inherits BerichtTest

    <Fact>
    Public Sub JahresblattRechnetAufDieDuengeflaecheOhneVerbotsflaechen()
        Dim hof = NeuerBetrieb("Hofmann")
        ' Setting the current farm is what excludes the neighbour's field. Only hof's 2024 fields
        ' count toward the 30 ha.
        DModell.AktuellerBetrieb = hof
        Dim weizen = NeueKultur("Winterweizen", "A")
        Dim gross = NeuerSchlag(hof, "Breite", 2024, 26, weizen)
        gross.DuenegeVerbot = 1                 ' 1 ha banned from any fertiliser
        ' The slurry ban area is printed on its own. Unlike DuenegeVerbot, it is not subtracted
        ' from the 30 ha.
        gross.GuelleVerbot = 2.5
        NeuerSchlag(hof, "Anger", 2024, 5, weizen)
        NeuerSchlag(hof, "Vorjahr", 2023, 40, weizen)            ' another year
        NeuerSchlag(NeuerBetrieb("Nachbar"), "Fremd", 2024, 40, weizen)   ' another farm
        ' Only Weide and AbgangsListe are assigned here. Ausgberacht, Geplant, ZugangsListe and
        ' Aufnahme are used below without being set.
        Dim jahr As New VmJahresDungMengen With {.Jahr = 2024, .Weide = New DungWert, .AbgangsListe = New List(Of VmZuAbgang)}
        jahr.Ausgberacht.N = 1200
        jahr.Weide.N = 300
        jahr.Geplant.N = 600
        jahr.ZugangsListe.Add(New VmZuAbgang With {.Mittel = New Betriebsmittel.WirtschaftsDuenger(Nothing) With {.Name = "Rindergülle", .DosierEH = Einheit(21)}, .Menge = 250})
        jahr.Aufnahme.N = 1000

        Dim text = PdfLesen.Seiten(New ProFluraPrint.OrgDungJahr("OrganischeDüngung.pdf").Create(jahr))(0)

        Assert.Contains("N-Organisch 2024", text)
        Assert.Contains("Düngefläche 30,00", text)          ' 26 + 5 ha less 1 ha banned
        Assert.Contains("Gülleverbotsfläche 2,50", text)
        Assert.Contains("50,0", text)                        ' (1200 + 300) kg / 30 ha
        Assert.Contains("20,0", text)                        ' 600 kg planned / 30 ha
        ' This is the sum 50 + 20 kg N per hectare.
        Assert.Contains("70,0", text)
        Assert.Contains("Jahressaldo Wirtschaftsdünger 2024", text)
        Assert.Contains("+ Aufnahme", text)
        Assert.Contains("Rindergülle 250 m³", text)
        ' The received 1000 kg N appears in German number format.
        Assert.Contains("1.000,0", text)
    End Sub

End Class
