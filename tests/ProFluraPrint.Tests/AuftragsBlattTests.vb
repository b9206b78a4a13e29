Imports Datenmodel
Imports Datenmodel.Buchen

''' <summary>
''' Each test builds a booking from objects created with Nothing owners, prints it with
''' AuftragsBlatt.create, and reads the text back page by page.
''' </summary>
Public Class AuftragsBlattTests
    Inherits BerichtTest

    ''' <summary>
    ''' A spraying order on two fields (5 ha and 6.5 ha) with 300 l/ha of spray liquid and 2 l/ha of
    ''' a product, run with a 1000 l sprayer.
    ''' </summary>
    <Fact>
    Public Sub SpritzauftragTeiltDieBruehmengeAufTankfuellungenUndSchlaege()
        Dim hof = NeuerBetrieb("Hofmann")
        Dim weizen = NeueKultur("Winterweizen", "A")
        ' Behaelterinhalt 1000 is the tank size that the tank split is based on.
        Dim spritze As New GrundDaten.Maschinen.Maschine(Nothing) With {
            .Name = "Feldspritze 24 m", .MaschinenTyp = New Stammdaten.StammdatenMaster.StammdatenElement(6, "Spritze"), .Behaelterinhalt = 1000}
        Dim kombi As New GrundDaten.MaschinenKombinationen.MaschinenKombi(Nothing) With {.Name = "Spritzen"}
        kombi.MaschinenEinsatzListe.Add(New GrundDaten.MaschinenEinsaetze.MaschinenEinsatz(Nothing) With {.Maschine = spritze, .Kombination = kombi})
        Dim buchung As New Sammelbuchung(Nothing, BuchungsBereich.Pflanzenschutz) With {
            .Mitarbeiter = New GrundDaten.Mitarbeitende.Mitarbeiter(Nothing) With {.Name = "Bauer"},
            .Taetigkeit = New GrundDaten.Arbeitsgaenge.Arbeitsgang(Nothing) With {.Name = "Pflanzenschutz", .Bereich = "P"},
            .MaschinenKombi = kombi, .Status = BuchungsStatus.Auftrag}
        ' Together the two fields make 5 + 6.5 = 11.5 ha.
        Dim breite = NeuerSchlag(hof, "Breite", 2024, 5, weizen)
        Dim anger = NeuerSchlag(hof, "Anger", 2024, 6.5, weizen)
        ' Both assignments share one date. Reihung 1 and 2 set the field order.
        buchung.Zuordnungen.Add(New BuchungsZuordnung(Nothing) With {.Schlag = breite, .Datum = #4/22/2024#, .Sammelbuchung = buchung, .Reihung = 1})
        buchung.Zuordnungen.Add(New BuchungsZuordnung(Nothing) With {.Schlag = anger, .Datum = #4/22/2024#, .Sammelbuchung = buchung, .Reihung = 2})
        Dim bruehe As New Betriebsmittel.BetriebsmittelElementMaster With {.Name = "Spritzbrühe", .DosierEH = Einheit(1)}
        ' 300 l/ha of spray liquid. Over 11.5 ha this is 3450 l, which gives three 1000 l tanks
        ' plus 450 l.
        buchung.Details.Add(New PSRahmenDetail(Nothing) With {.Mittel = bruehe, .Menge = 300})
        Dim fungizid As New Betriebsmittel.PsMittel(Nothing) With {.Name = "Fungizid X", .DosierEH = Einheit(1), .PSNummer = "024711-00"}
        buchung.Details.Add(New PsDetail(Nothing) With {.Mittel = fungizid, .Menge = 2})

        Dim pfad = New ProFluraPrint.AuftragsBlatt("Arbeitsauftrag.pdf").create(buchung)

        ' GetTempPath ends with a separator, so one is added back to the directory name before
        ' comparing.
        Assert.Equal(IO.Path.GetTempPath(), IO.Path.GetDirectoryName(pfad) & IO.Path.DirectorySeparatorChar)
        Assert.Matches("^Arbeitsauftrag_[^:/]+ \d+\.pdf$", IO.Path.GetFileName(pfad))   ' name, date, time, ms
        Dim seiten = PdfLesen.Seiten(pfad)

        Assert.Single(seiten)
        Dim text = seiten(0)
        Assert.Contains("Arbeitsauftrag: Bauer", text)
        Assert.Contains("22.04.2024", text)
        Assert.Contains("Feldspritze 24 m", text)
        Assert.Contains("3 x volle Spritze", text)           ' 300 l/ha × 11.5 ha = 3450 l: 3 full tanks
        ' Traced: a full tank covers 1000/300 = 3.333 ha, which takes 6.667 l of product. The last
        ' 450 l covers 1.5 ha, which takes 3 l. In total 11.5 ha × 2 = 23 l.
        Assert.Contains("Fungizid X 2 l/ha 6,667 l 3 l 23 l", text)   ' per full tank, last tank (450 l), total
        Assert.Contains("Breite", text)
        Assert.Contains("1500 l", text)                      ' spray liquid per field: 5 ha × 300 l
        ' 6.5 ha × 300 l for Anger.
        Assert.Contains("1950 l", text)
        ' The German culture from BerichtTest prints 11,5 with a decimal comma.
        Assert.Contains("11,5 ha 3450 l", text)
    End Sub

    ''' <summary>
    ''' Deleted spray liquid details, one before and one after the valid 300 l/ha, give neither the
    ''' nozzle nor the tank split.
    ''' </summary>
    <Fact>
    Public Sub SpritzauftragUebergehtGeloeschteBruehmengen()
        Dim spritze As New GrundDaten.Maschinen.Maschine(Nothing) With {
            .Name = "Feldspritze 24 m", .MaschinenTyp = New Stammdaten.StammdatenMaster.StammdatenElement(6, "Spritze"), .Behaelterinhalt = 1000,
            .DuesenListe = New ObjectModel.ObservableCollection(Of GrundDaten.SpritzDuesen.SpritzDuese)}
        Dim alt As New GrundDaten.SpritzDuesen.SpritzDuese(Nothing) With {.Id = Guid.NewGuid, .Fabrikat = "Alt", .NennWeite = "05"}
        ' Two nozzles. Only the one on the undeleted detail may be printed.
        Dim neu As New GrundDaten.SpritzDuesen.SpritzDuese(Nothing) With {.Id = Guid.NewGuid, .Fabrikat = "Neu", .NennWeite = "025"}
        spritze.DuesenListe.Add(alt)
        spritze.DuesenListe.Add(neu)
        Dim kombi As New GrundDaten.MaschinenKombinationen.MaschinenKombi(Nothing) With {.Name = "Spritzen"}
        kombi.MaschinenEinsatzListe.Add(New GrundDaten.MaschinenEinsaetze.MaschinenEinsatz(Nothing) With {.Maschine = spritze, .Kombination = kombi})
        Dim buchung As New Sammelbuchung(Nothing, BuchungsBereich.Pflanzenschutz) With {
            .Mitarbeiter = New GrundDaten.Mitarbeitende.Mitarbeiter(Nothing) With {.Name = "Bauer"},
            .Taetigkeit = New GrundDaten.Arbeitsgaenge.Arbeitsgang(Nothing) With {.Name = "Pflanzenschutz", .Bereich = "P"},
            .MaschinenKombi = kombi, .Status = BuchungsStatus.Auftrag}
        ' A single 11.5 ha field keeps the same totals as the two-field test, so the same tank and
        ' product figures are expected.
        buchung.Zuordnungen.Add(New BuchungsZuordnung(Nothing) With {.Schlag = NeuerSchlag(NeuerBetrieb("Hofmann"), "Breite", 2024, 11.5, NeueKultur("Winterweizen", "A")),
            .Datum = #4/22/2024#, .Sammelbuchung = buchung, .Reihung = 1})
        Dim bruehe As New Betriebsmittel.BetriebsmittelElementMaster With {.Name = "Spritzbrühe", .DosierEH = Einheit(1)}
        ' Deleted at 500 l/ha. If it were used, 5750 l would give five full tanks and the Alt
        ' nozzle.
        buchung.Details.Add(New PSRahmenDetail(Nothing) With {.Mittel = bruehe, .Menge = 500, .Duesen = alt.Id.Value, .geloescht = True})
        buchung.Details.Add(New PSRahmenDetail(Nothing) With {.Mittel = bruehe, .Menge = 300, .Duesen = neu.Id.Value})
        buchung.Details.Add(New PSRahmenDetail(Nothing) With {.Mittel = bruehe, .Menge = 500, .Duesen = alt.Id.Value, .geloescht = True})
        buchung.Details.Add(New PsDetail(Nothing) With {.Mittel = New Betriebsmittel.PsMittel(Nothing) With {.Name = "Fungizid X", .DosierEH = Einheit(1)}, .Menge = 2})

        Dim text = PdfLesen.Seiten(New ProFluraPrint.AuftragsBlatt("Arbeitsauftrag.pdf").create(buchung))(0)

        Assert.Contains("Neu 025", text)
        Assert.DoesNotContain("Alt 05", text)
        Assert.Contains("3 x volle Spritze", text)           ' 300 l/ha × 11.5 ha = 3450 l, not 500 l/ha
        Assert.Contains("Fungizid X 2 l/ha 6,667 l 3 l 23 l", text)
    End Sub

    ''' <summary>
    ''' A spraying order without a machine combination prints the products without tank columns.
    ''' </summary>
    <Fact>
    Public Sub SpritzauftragOhneMaschinenKombiDrucktOhneTankspalten()
        ' No MaschinenKombi, so there is no tank size to split by.
        Dim buchung As New Sammelbuchung(Nothing, BuchungsBereich.Pflanzenschutz) With {
            .Mitarbeiter = New GrundDaten.Mitarbeitende.Mitarbeiter(Nothing) With {.Name = "Bauer"},
            .Taetigkeit = New GrundDaten.Arbeitsgaenge.Arbeitsgang(Nothing) With {.Name = "Pflanzenschutz", .Bereich = "P"}}
        buchung.Zuordnungen.Add(New BuchungsZuordnung(Nothing) With {.Schlag = NeuerSchlag(NeuerBetrieb("Hofmann"), "Breite", 2024, 5, NeueKultur("Winterweizen", "A")),
            .Datum = #4/22/2024#, .Sammelbuchung = buchung, .Reihung = 1})
        buchung.Details.Add(New PsDetail(Nothing) With {.Mittel = New Betriebsmittel.PsMittel(Nothing) With {.Name = "Fungizid X", .DosierEH = Einheit(1)}, .Menge = 2})

        Dim text = PdfLesen.Seiten(New ProFluraPrint.AuftragsBlatt("Arbeitsauftrag.pdf").create(buchung))(0)

        ' With no tank columns, only the total remains: 2 l/ha × 5 ha = 10 l.
        Assert.Contains("Fungizid X 2 l/ha 10 l", text)
        Assert.DoesNotContain("Letzte Spritze", text)
    End Sub

    ''' <summary>
    ''' With a Satz on a field, the field table has the columns Schlag, Satz and Betrieb side by
    ''' side, a third of the width each.
    ''' </summary>
    <Fact>
    Public Sub SchlagTabelleMitSatzSetztDieSpaltenNebeneinander()
        Dim breite = NeuerSchlag(NeuerBetrieb("Hofmann"), "Breite", 2024, 2, NeueKultur("Porree", "G"))
        Dim buchung As New Sammelbuchung(Nothing, BuchungsBereich.Mechanisch) With {
            .Mitarbeiter = New GrundDaten.Mitarbeitende.Mitarbeiter(Nothing) With {.Name = "Bauer"},
            .Taetigkeit = New GrundDaten.Arbeitsgaenge.Arbeitsgang(Nothing) With {.Name = "Hacken", .Bereich = "M"},
            .MaschinenKombi = New GrundDaten.MaschinenKombinationen.MaschinenKombi(Nothing) With {.Name = "Hacke"}}
        ' A Satz on the assignment brings the Satz column into the field table.
        buchung.Zuordnungen.Add(New BuchungsZuordnung(Nothing) With {.Schlag = breite, .Satz = New GrundDaten.Saetze.Satz(Nothing) With {.Name = "Frühsatz"},
            .Datum = #5/6/2024#, .Sammelbuchung = buchung, .Reihung = 1})

        Dim pfad = New ProFluraPrint.AuftragsBlatt("Arbeitsauftrag.pdf").create(buchung)

        ' Maps each word on page 1 to its left edge in PDF points. A word that appears twice keeps
        ' its last position.
        Dim links As New Dictionary(Of String, Double)
        Using doc = UglyToad.PdfPig.PdfDocument.Open(pfad)
            For Each w In doc.GetPage(1).GetWords()
                links(w.Text) = w.BoundingBox.Left
            Next
        End Using
        ' The PDF is deleted once its words have been read.
        IO.File.Delete(pfad)
        ' Frühsatz must sit at least 100 points right of Breite and 100 points left of Hofmann,
        ' which places it in the middle column.
        Assert.InRange(links("Frühsatz"), links("Breite") + 100, links("Hofmann") - 100)
    End Sub

End Class
