Imports ImExport.Bodenproben

''' <summary>
''' Lab result files: the lab recognised by its header row, the values read into soil samples with
''' their content classes, and the samples stored through the data model.
''' </summary>
Public Class BodenprobenTests
    Inherits DatenbankTest

    Public Sub New(fixture As DatenbankFixture)
        MyBase.New(fixture)
    End Sub

    <Fact>
    Public Sub Laborkopf_erkannt_Klassen_aus_den_Schwellen_der_Bodenart_und_gespeichert()
        Dim erkennen As New BodenProbenErkennen With {.Datei = Datei("AgroLab.csv")}
        erkennen.Einlesen(False)

        Dim labor = Assert.IsType(Of AgroLab)(erkennen.Ergebnis)
        Assert.Equal(2, labor.ProbenListe.Count)
        Dim bach = labor.ProbenListe(0)
        Assert.Equal("Am Bach", bach.Name)
        Assert.Equal("B101", bach.ProbenNr)
        Assert.Equal(#3/12/2025#, bach.Datum)
        Assert.Equal(6.4, bach.pHWert)
        ' sandy loam (group 2): P2O5 15 ≤ 24 → C, K2O 20 ≤ 25 → C, Mg 5 ≤ 7 → B
        Assert.Equal("sL", bach.Bodenart.Id)
        Assert.Equal({"C", "C", "B"}, {bach.PKlasse.Id, bach.KKlasse.Id, bach.MgKlasse.Id})
        ' sand (group 1): P2O5 30 ≤ 34 → D, K2O 10 ≤ 15 → C, Mg 1 ≤ 2 → A
        Dim hof = labor.ProbenListe(1)
        Assert.Equal({"D", "C", "A"}, {hof.PKlasse.Id, hof.KKlasse.Id, hof.MgKlasse.Id})

        erkennen.Ergebnis.Speichern()
        Assert.Equal(15.0, CDbl(f.Wert("SELECT P2O5Gehalt FROM bodenproben WHERE Name='Am Bach'")))
        Assert.Equal("D", f.Wert("SELECT PKlasse FROM bodenproben WHERE Name='Hinterm Hof'"))
    End Sub

    <Fact>
    Public Sub Unbekannter_Kopf_geht_an_den_universellen_Import_mit_Spaltenzuordnung()
        Dim kopf = IO.File.ReadAllLines(Datei("Universal.csv"))(0).Split(";"c)
        Assert.Null(New BodenProbenErkennen().LaborErmitteln(kopf))

        Dim uni As New VmBuUniversal With {.DateiName = Datei("Universal.csv")}
        uni.DateiAuswerten()
        Assert.Equal(7, uni.Spaltenliste.Count)
        Dim zuordnen = Sub(spalte As Integer, typ As DBSpalte.ColTyp)
                           uni.Spaltenliste(spalte).AktuelleSpalte = uni.Spaltenliste(spalte).Spalten.First(Function(s) s.SpaltenTyp = typ)
                       End Sub
        zuordnen(0, DBSpalte.ColTyp.Nummer)
        zuordnen(1, DBSpalte.ColTyp.Name)
        zuordnen(2, DBSpalte.ColTyp.Datum)
        zuordnen(3, DBSpalte.ColTyp.PGehalt)
        zuordnen(4, DBSpalte.ColTyp.K2OGehalt)
        ' Name, date, P and K are there, the soil type is not yet: not enough to import.
        Assert.False(uni.DatenOK)
        zuordnen(5, DBSpalte.ColTyp.Bodenart)
        Assert.True(uni.DatenOK)
        ' A value that is no soil type of the master data gets the default, which the user may change.
        Assert.Equal({"sL", "Sand"}, uni.BodenArten.Select(Function(b) b.ProbenWert))
        Assert.Equal("sL", uni.BodenArten(0).AktuelleBodenart.Id)
        uni.BodenArten(1).AktuelleBodenart = f.Daten.Stammdaten.Bodenart.GetElement("S")
        ' Two columns of one type are refused.
        zuordnen(6, DBSpalte.ColTyp.Name)
        Assert.False(uni.DatenOK)
        zuordnen(6, DBSpalte.ColTyp.AGTyp)
        uni.AckerGLTypen.First(Function(a) a.ProbenWert = "GL").AktuellerAGTyp = f.Daten.Stammdaten.NutzTyp.GetElement(2)
        Assert.True(uni.DatenOK)

        uni.ProbenErstellen()
        uni.Speichern()

        Dim wiese = uni.ProbenListe(0)
        ' P as element: 6.5 × 2.2914 = 14.9 P2O5 → C in group 2; K2O 30 ≤ 35 → D; no Mg, no Mg class.
        Assert.Equal(14.89, Math.Round(wiese.P2O5Gehalt, 2))
        Assert.Equal({"C", "D"}, {wiese.PKlasse.Id, wiese.KKlasse.Id})
        Assert.Null(wiese.MgKlasse)
        Assert.Same(f.Daten.Stammdaten.NutzTyp.GetElement(2), wiese.NutzTyp)
        Assert.Same(f.Daten.AktuellerBetrieb, wiese.Betrieb)
        Assert.Equal("S", f.Wert("SELECT Bodenart FROM bodenproben WHERE Name='Sandacker'"))
        Assert.Equal(#4/5/2025#, CDate(f.Wert("SELECT Datum FROM bodenproben WHERE Name='Lange Wiese'")))
    End Sub

    <Fact>
    Public Sub Universeller_Import_mit_unlesbarem_Datum_und_kurzer_Zeile()
        Dim pfad = IO.Path.Combine(IO.Path.GetTempPath(), "universal_" & Guid.NewGuid.ToString("N") & ".csv")
        IO.File.WriteAllLines(pfad, {
            "Probe;Feld;Datum;P2O5;K2O;Boden;Nutzung",
            "21;Rain;unbekannt;12;20;sL;GL",
            "22;Senke;06.04.2025;18;25"})
        Dim uni As New VmBuUniversal With {.DateiName = pfad, .Datum = #5/1/2025#}
        uni.DateiAuswerten()
        For Each z In {(0, DBSpalte.ColTyp.Nummer), (1, DBSpalte.ColTyp.Name), (2, DBSpalte.ColTyp.Datum), (3, DBSpalte.ColTyp.P2O5Gehalt),
                       (4, DBSpalte.ColTyp.K2OGehalt), (5, DBSpalte.ColTyp.Bodenart), (6, DBSpalte.ColTyp.AGTyp)}
            uni.Spaltenliste(z.Item1).AktuelleSpalte = uni.Spaltenliste(z.Item1).Spalten.First(Function(s) s.SpaltenTyp = z.Item2)
        Next

        uni.ProbenErstellen()

        ' The unreadable date takes the date entered in the dialog; the cells missing at the end
        ' of the second row count as empty.
        Assert.Equal({#5/1/2025#, #4/6/2025#}, uni.ProbenListe.Select(Function(p) p.Datum))
        Assert.Equal(18.0, uni.ProbenListe(1).P2O5Gehalt)
        Assert.Null(uni.ProbenListe(1).Bodenart)
    End Sub

    <Fact>
    Public Sub Valnonia_Datei_Bodenprobe_und_Nmin_Buchung_dem_Schlag_zugeordnet()
        Dim j = Now.Year
        Dim breite = f.NeuerSchlag("Breite", 31)
        Dim pfad = IO.Path.Combine(IO.Path.GetTempPath(), "valnonia_" & Guid.NewGuid.ToString("N") & ".csv")
        IO.File.WriteAllLines(pfad, {
            "Jahr;Auftrag vom;AuftragsNr;Probenahme;Nmin-Analyse am;PK-Analyse am;Nmin-Nr;PK-Nr. 1;Schlag-Nr.;Schlagbezeichnung;Schlagzusatz;Bodenart1;Element;0-30cm;30-60cm;60-90cm",
            $"{j};01.03.{j};A1;10.03.{j};12.03.{j};;N-11;;31;Breite;Ost;sL;Nmin;25;18;7",
            $"{j};01.03.{j};A1;10.03.{j};;15.03.{j};;P-11;31;Breite;Ost;sL;pH-Wert;6,2;;",
            $"{j};01.03.{j};A1;10.03.{j};;15.03.{j};;P-11;31;Breite;Ost;sL;Phosphor;15;;",
            $"{j};01.03.{j};A1;10.03.{j};;15.03.{j};;P-11;31;Breite;Ost;sL;Kalium;20;;",
            $"{j};01.03.{j};A1;10.03.{j};12.03.{j};;N-12;;99;Irgendwo;;sL;Nmin;30;;"})

        Dim erkennen As New BodenProbenErkennen With {.Datei = pfad}
        erkennen.Einlesen(False)
        Dim valnonia = Assert.IsType(Of ValnoniaCSV)(erkennen.Ergebnis)

        ' One sample from the three element rows of P-11, named after field number and name.
        Dim probe = Assert.Single(valnonia.ProbenListe)
        Assert.Equal("31 Breite", probe.Name)
        Assert.Equal(6.2, probe.pHWert)
        Assert.Equal({"C", "C"}, {probe.PKlasse.Id, probe.KKlasse.Id})
        Assert.Same(breite, Assert.Single(valnonia.BUZoListe).Schlag)
        ' Two Nmin bookings; only the one of a known field gets it.
        Assert.Equal(2, valnonia.NminProben.Count)
        Assert.Same(breite, valnonia.NminProben(0).Schlag)
        Assert.Null(valnonia.NminProben(1).Schlag)
        Dim nmin = CType(valnonia.NminProben(0).Sammelbuchung.Details(0), Buchen.NminDetail)
        Assert.Equal({25, 18, 7, 90}, {nmin.N0030, nmin.N3060, nmin.N6090, nmin.Tiefe})

        valnonia.SchlagzuordnungSpeichern = True
        erkennen.Ergebnis.Speichern()
        Assert.Equal(breite.Id.ToString, f.Wert($"SELECT Schlag FROM buzuordnung WHERE Probe='{probe.Id}'").ToString)
        Assert.Equal(25, CInt(f.Wert("SELECT N0030 FROM nmindetail WHERE ProbeNr='N-11'")))
        Assert.Null(f.Wert("SELECT N0030 FROM nmindetail WHERE ProbeNr='N-12'"))
    End Sub

    <Fact>
    Public Sub Valnonia_Datei_ordnet_nur_Schlaege_des_aktuellen_Betriebs_zu()
        Dim j = Now.Year
        ' A field of another farm with the same number, listed before the farm's own.
        Dim fremd = f.NeuerSchlag("Fremdacker", 47)
        fremd.Betrieb = New GrundDaten.Betriebe.Betrieb(f.Daten.Grunddaten.Betriebe) With {.Id = Guid.NewGuid}
        Dim eigen = f.NeuerSchlag("Eigenacker", 47)
        Dim pfad = IO.Path.Combine(IO.Path.GetTempPath(), "valnonia_" & Guid.NewGuid.ToString("N") & ".csv")
        IO.File.WriteAllLines(pfad, {
            "Jahr;Auftrag vom;AuftragsNr;Probenahme;Nmin-Analyse am;PK-Analyse am;Nmin-Nr;PK-Nr. 1;Schlag-Nr.;Schlagbezeichnung;Schlagzusatz;Bodenart1;Element;0-30cm;30-60cm;60-90cm",
            $"{j};01.03.{j};A4;11.03.{j};13.03.{j};;N-47;;47;Eigenacker;;sL;Nmin;22;;",
            $"{j};01.03.{j};A4;11.03.{j};;15.03.{j};;P-47;47;Eigenacker;;sL;Phosphor;15;;"})

        Dim erkennen As New BodenProbenErkennen With {.Datei = pfad}
        erkennen.Einlesen(False)
        Dim valnonia = Assert.IsType(Of ValnoniaCSV)(erkennen.Ergebnis)

        Assert.Same(eigen, Assert.Single(valnonia.BUZoListe).Schlag)
        Assert.Same(eigen, Assert.Single(valnonia.NminProben).Schlag)
    End Sub
End Class
