Imports Datenmodel
Imports Datenmodel.Buchen

Public Class SchlagkarteTests
    Inherits BerichtTest

    ''' <summary>
    ''' This builds a collective booking from the given details and ties it to the field through one
    ''' assignment that carries the date. The assignment is stored in the field's dictionary, where
    ''' the card finds it. The booking is returned so callers can still change its Status or mark it
    ''' deleted.
    ''' </summary>
    Private Shared Function Buchung(schlag As GrundDaten.Schlaege.Schlag, bereich As BuchungsBereich, datum As Date, ParamArray details As BuchungsDetailElementMaster()) As Sammelbuchung
        Dim sb As New Sammelbuchung(Nothing, bereich) With {.Id = Guid.NewGuid, .EC = "00"}
        For Each d In details
            sb.Details.Add(d)
        Next
        Dim z As New BuchungsZuordnung(Nothing) With {.Id = Guid.NewGuid, .Schlag = schlag, .Sammelbuchung = sb, .Datum = datum, .Dauer = 1.5}
        sb.Zuordnungen.Add(z)
        schlag.BuchungsZuordnungen.Add(z.Id.Value, z)
        Return sb
    End Function

    <Fact>
    Public Sub SchlagkarteZeigtGebuchteMassnahmenJeBereich()
        ' The program configuration is created only when absent, so one left by another test is
        ' kept.
        If DModell.ProgrammConfig Is Nothing Then DModell.ProgrammConfig = New ProFluraConfiguration
        Dim schlag = NeuerSchlag(NeuerBetrieb("Hofmann"), "Breite", 2024, 5, NeueKultur("Winterweizen", "A"))
        ' The closed square spans E 7.85–7.86 and N 48.00–48.01, with its first point repeated
        ' last. Its middle, 7.855/48.005, is the point asserted as "N 48,00500; E 7,85500".
        schlag.GeoDaten = New GrundDaten.GeoDaten.GeoData(Nothing) With {.GData = "7.85,48.00 7.86,48.00 7.86,48.01 7.85,48.01 7.85,48.00"}
        schlag.Duegebedarfsrechnugen = New ObjectModel.ObservableCollection(Of GrundDaten.DungBedarfswerte.DuengeBedarf)
        schlag.Kommentar = "Drainage erneuern"
        ' Without KommentarDrucken the note would not be expected under "Jahresspezifische
        ' Notizen".
        schlag.KommentarDrucken = True
        Dim kas As New Betriebsmittel.MineralDuenger(Nothing) With {.Name = "KAS 27", .DosierEH = Einheit(2), .NGehalt = 27}
        ' Einheit(2) is kg. At 200 kg/ha with 27 % N, this gives 54 kg N/ha.
        Buchung(schlag, BuchungsBereich.Mineraldüngung, #3/12/2024#, New MdDetail(Nothing) With {.Mittel = kas, .Menge = 200})
        Dim fungizid As New Betriebsmittel.PsMittel(Nothing) With {.Name = "Fungizid X", .DosierEH = Einheit(1), .PSNummer = "024711-00"}
        Buchung(schlag, BuchungsBereich.Pflanzenschutz, #4/22/2024#,
                New PsDetail(Nothing) With {.Mittel = fungizid, .Menge = 2},
                New PSRahmenDetail(Nothing) With {.Mittel = New Betriebsmittel.BetriebsmittelElementMaster With {.Name = "Spritzbrühe", .DosierEH = Einheit(1)}, .Menge = 300})
        ' The returned booking is turned into an order after creation. Orders must not be printed.
        Buchung(schlag, BuchungsBereich.Pflanzenschutz, #5/2/2024#, New PsDetail(Nothing) With {.Mittel = New Betriebsmittel.PsMittel(Nothing) With {.Name = "Auftragsmittel"}, .Menge = 1}).Status = BuchungsStatus.Auftrag
        Buchung(schlag, BuchungsBereich.Pflanzenschutz, #5/3/2024#, New PsDetail(Nothing) With {.Mittel = New Betriebsmittel.PsMittel(Nothing) With {.Name = "Geloeschtes Mittel"}, .Menge = 1}).geloescht = True
        ' MD and PS select the mineral fertiliser and plant protection sections. DungSumme adds
        ' the nutrient balance checked below.
        Dim umfang As New ProFluraPrint.DruckUmfang With {.Titel = "Schlagkarte", .Schlagliste = New List(Of GrundDaten.Schlaege.Schlag) From {schlag}, .MD = True, .PS = True, .DungSumme = True}

        Dim seiten = PdfLesen.Seiten(New ProFluraPrint.Schlagkarte("Schlagkarte.pdf").create(umfang))

        Assert.Single(seiten)
        Dim text = seiten(0)
        Assert.Contains("7 Breite", text)
        Assert.Contains("Erntejahr: 2024", text)
        Assert.Contains("N 48,00500; E 7,85500", text)      ' inner point of the outline, drawn with its sketch
        Assert.Contains("Winterweizen", text)
        Assert.Contains("Mineraldünger", text)
        Assert.Contains("12.03.2024", text)
        Assert.Contains("KAS 27", text)
        Assert.Contains("27% = 54 kg/ha", text)              ' 27 % N of 200 kg/ha
        Assert.Contains("Pflanzenschutz", text)
        Assert.Contains("Fungizid X", text)
        Assert.Contains("024711-00", text)
        Assert.Contains("Brühmenge:", text)
        Assert.DoesNotContain("Auftragsmittel", text)        ' orders are not printed
        Assert.DoesNotContain("Geloeschtes", text)
        Assert.Contains("Zufuhr Handeldünger: 54 kg/ha 54 kg/ha", text)   ' the nutrient balance
        Assert.Contains("Jahresspezifische Notizen", text)
        Assert.Contains("Drainage erneuern", text)
    End Sub

    <Fact>
    Public Sub SchlagkopfWirdNachDemSeitenumbruchWiederholt()
        If DModell.ProgrammConfig Is Nothing Then DModell.ProgrammConfig = New ProFluraConfiguration
        Dim schlag = NeuerSchlag(NeuerBetrieb("Hofmann"), "Langer Acker", 2024, 3, NeueKultur("Mais", "A"))
        ' The FLIK must reappear in the repeated field header on page two.
        schlag.FLIK = "DEBWLI0599999999"
        Dim walze As New Betriebsmittel.MineralDuenger(Nothing) With {.Name = "Kalk", .DosierEH = Einheit(2)}
        ' This adds 40 bookings, dated 02.03. to 10.04.2024, with amounts 101 to 140 kg/ha.
        For tag = 1 To 40
            Buchung(schlag, BuchungsBereich.Mineraldüngung, #3/1/2024#.AddDays(tag), New MdDetail(Nothing) With {.Mittel = walze, .Menge = 100 + tag})
        Next

        Dim seiten = PdfLesen.Seiten(New ProFluraPrint.Schlagkarte("Schlagkarte.pdf").create(
            New ProFluraPrint.DruckUmfang With {.Schlagliste = New List(Of GrundDaten.Schlaege.Schlag) From {schlag}, .MD = True}))

        Assert.True(seiten.Count > 1, "40 entries fit on one page")
        Assert.Contains("7 Langer Acker", seiten(1))
        Assert.Contains("FLIK: DEBWLI0599999999", seiten(1))
        Assert.Contains("140 kg/ha", seiten.Last())          ' the last entry
        ' The first entry must appear on exactly one page, not again after the break.
        Assert.Single(seiten.Where(Function(s) s.Contains("02.03.2024")))
    End Sub

End Class
