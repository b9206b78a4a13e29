Imports ImExport.Valnonia
Imports ImExport.Valnonia.Ergebnis
Imports Newtonsoft.Json.Linq

''' <summary>
''' Samples ordered at the lab as JSON over SFTP; lab results as JSON with their PDFs: the soil
''' sample and the Nmin booking of the ordered field, with the documents logged.
''' </summary>
Public Class ValnoniaTests
    Inherits DatenbankTest

    Public Sub New(fixture As DatenbankFixture)
        MyBase.New(fixture)
    End Sub

    ''' <summary>
    ''' Builds a lab result JSON. auftrag becomes Kopf.AuftragsNr; nr gives the analysis numbers
    ''' "N"+nr and "PK"+nr; datum is both sample date and Nmin analysis date. Example: nr "51"
    ''' yields the soil sample PK51 that the asserts look up.
    ''' </summary>
    Private Shared Function Ergebnis(auftrag As String, nr As String, datum As String) As String
        Return "{""Version"":""1"",""Kopf"":{""AuftragsNr"":""" & auftrag & """}," &
            """Nmin"":{""AnalyseNrNmin"":""N" & nr & """,""ProbeDatum"":""" & datum & """,""AnalyseDatumNmin"":""" & datum & """}," &
            """PK"":{""AnalyseNrPK"":""PK" & nr & """,""ProbeDatum"":""" & datum & """,""Bodenart0-30cm"":""l´S""," &
            """Boden"":[{""PH_Wert"":6.1,""PH_Klasse"":""C"",""P_Wert"":18,""P_Klasse"":""C"",""K_Wert"":11,""K_Klasse"":""B"",""MG_Wert"":6,""MG_Klasse"":""C""}]}," &
            """Elemente"":[{""Element"":""Nmin"",""0-30cm"":30,""30-60cm"":20},{""Element"":""Humus"",""0-30cm"":2.4}]}"
    End Function

    ''' <summary>The sample choice as the user confirms it: Nmin with a P, K, Mg analysis.</summary>
    Private Class Bestellung
        Inherits BOLAPerstellen
        ''' <summary>
        ''' Replaces the user's sample choice. Single throws unless there is exactly one list
        ''' holding exactly one sample. Returning True lets the order go on with the Bodenprobe
        ''' settings made here.
        ''' </summary>
        Protected Overrides Function ProbenwahlZeigen() As Boolean
            Dim probe = ProbenListe.Single.ProbenListe.Single
            probe.ProbenArt = ValnoniaProbenArt.Bodenprobe
            probe.Bodenanalyse = True
            probe.PKMG = True
            Return True
        End Function
    End Class

    <Fact>
    Public Sub Bodenprobe_als_JSON_an_den_Laborserver_der_Einstellung()
        ' Takes the first non-container crop that has a ValnoniaKultur, so the order can name a
        ' KulturNmin.
        Dim kultur = f.Daten.Grunddaten.Kulturen.KulturListe.Values.First(Function(k) k.ValnoniaKultur IsNot Nothing AndAlso Not k.IstContainer)
        Dim schlag = f.NeuerSchlag("Kirchacker", 53)
        ' The old main crop becomes the previous crop before the new crop is set and the field is
        ' saved.
        schlag.Vorkultur = schlag.Hauptkultur
        schlag.Hauptkultur = kultur
        f.Daten.Query(schlag.Speichern(False, True), True)
        Dim fehler As Exception = Nothing
        ' The handler only keeps the exception passed to it.
        Dim h As Daten.RaisErrorEventHandler = Sub(ex, wo, r) fehler = ex
        Assert.True(f.ProbeBeimLaborBestellen(New Bestellung(), schlag, h))
        ' The order still returns True, even though the handler has been called at least once.
        Assert.NotNull(fehler)
        ' The order number is today's date as yyyyMMdd, then the field number 53, then "-0-0". The
        ' logged request is found under this name.
        Dim nr = $"{Now:yyyyMMdd}-53-0-0"
        Dim auftrag = JObject.Parse(CStr(f.Wert($"SELECT Data FROM kommunikationslog WHERE Datei='{nr}'")))
        Assert.Equal(nr, auftrag("Betrieb")("AuftragsNr").ToString)
        Assert.Equal("Kirchacker", auftrag("Schlag")("Schlagbezeichnung").ToString)
        Assert.True(CInt(auftrag("Schlag")("QSNr")) > 0)
        Dim boden = auftrag("Probenarten")("Boden")
        ' The Nmin order and the P, K, Mg analysis chosen in Bestellung show up as flags in the
        ' Probenarten.Boden part.
        Assert.True(CBool(boden("Stickstoff")("NO3-N")))
        Assert.Equal(kultur.ValnoniaKultur.Kultur, boden("Stickstoff")("KulturNmin")(0)("Kultur").ToString)
        Assert.True(CBool(boden("Bodenanalyse")("Grundnaehrstoffe")("phWertPKMg")))
    End Sub

    <Fact>
    Public Sub Ergebnis_mit_PDFs_als_Bodenprobe_und_Nmin_des_Auftragsschlags_gebucht()
        Dim j = Now.Year
        Dim schlag = f.NeuerSchlag("Kirchweg", 51)
        Dim ordner = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "valnonia_" & Guid.NewGuid.ToString("N"))).FullName
        Dim leser As New BOLAPeinlesen With {.FilePath = ordner}
        ' A51.json matches field 51 and has both PDFs. A52.json carries an order number for field
        ' 77 and has no PDFs.
        For Each dname In {"A51.json", "A51_PK.pdf", "A51_Nmin.pdf", "A52.json"}
            ' The lab writes ISO-8859-1.
            IO.File.WriteAllText(IO.Path.Combine(ordner, dname), If(dname = "A52.json", Ergebnis($"{j}0314-77-0-0", "52", $"14.03.{j}"), If(dname.EndsWith(".json"), Ergebnis($"{j}0314-51-0-0", "51", $"14.03.{j}"), "%PDF")), Text.Encoding.GetEncoding("ISO-8859-1"))
            ' Each written file is also added to the reader's FileList.
            leser.FileList.Add(dname)
        Next

        ' ReadProbe returns the names of the files it handled for this result, and both PDFs must
        ' be among them.
        Dim erledigt = leser.ReadProbe(IO.Path.Combine(ordner, "A51.json"))
        Assert.Contains("A51_PK.pdf", erledigt)
        Assert.Contains("A51_Nmin.pdf", erledigt)
        ' A result without its PDFs (and of an unknown field) stores nothing.
        leser.ReadProbe(IO.Path.Combine(ordner, "A52.json"))
        ' Speichern writes what the ReadProbe calls collected.
        leser.Speichern()

        Dim probeId = f.Wert("SELECT Id FROM bodenproben WHERE ProbenNr='PK51'")
        Assert.Equal("BU Kirchweg", f.Wert($"SELECT Name FROM bodenproben WHERE Id='{probeId}'"))
        ' The acute accent in the lab's "l´S" is stored as a grave accent.
        Assert.Equal("l`S", f.Wert($"SELECT Bodenart FROM bodenproben WHERE Id='{probeId}'"))
        Assert.Equal(2.4, CDbl(f.Wert($"SELECT Humus FROM bodenproben WHERE Id='{probeId}'")))
        Assert.Equal(schlag.Id.ToString, f.Wert($"SELECT Schlag FROM buzuordnung WHERE Probe='{probeId}'").ToString)
        ' The Nmin element's 0-30 cm and 30-60 cm values, 30 and 20, form one detail with depth
        ' 60, tied to the Nmin PDF.
        Assert.Equal("A51_Nmin.pdf", f.Wert("SELECT FileName FROM nmindetail WHERE N0030=30 AND N3060=20 AND Tiefe=60"))
        Assert.Equal(schlag.Id.ToString, f.Wert($"SELECT z.Schlag FROM buchungszuordnung z JOIN nmindetail n ON n.Sammelbuchung=z.Sammelbuchung WHERE n.FileName='A51_Nmin.pdf'").ToString)
        ' The two A51 PDFs give the two log entries.
        Assert.Equal(2L, CLng(f.Wert("SELECT COUNT(*) FROM kommunikationslog WHERE Datei LIKE 'A51%'")))
        Assert.Null(f.Wert("SELECT Id FROM bodenproben WHERE ProbenNr='PK52'"))
    End Sub

    <Fact>
    Public Sub Ergebnis_ohne_Analysedatum_speichert_nichts_davon()
        Dim j = Now.Year
        f.NeuerSchlag("Mühlacker", 57)
        Dim ordner = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "valnonia_" & Guid.NewGuid.ToString("N"))).FullName
        Dim leser As New BOLAPeinlesen With {.FilePath = ordner}
        For Each dname In {"A57.json", "A57_PK.pdf", "A57_Nmin.pdf"}
            ' Only AnalyseDatumNmin is emptied. Everything else matches the handled case.
            Dim inhalt = If(dname.EndsWith(".json"), Ergebnis($"{j}0314-57-0-0", "57", $"14.03.{j}").Replace($"""AnalyseDatumNmin"":""14.03.{j}""", """AnalyseDatumNmin"":"""""), "%PDF")
            IO.File.WriteAllText(IO.Path.Combine(ordner, dname), inhalt, Text.Encoding.GetEncoding("ISO-8859-1"))
            leser.FileList.Add(dname)
        Next

        ' The Nmin log entry needs the analysis date, so the result is not handled at all.
        Assert.Null(leser.ReadProbe(IO.Path.Combine(ordner, "A57.json")))
        leser.Speichern()

        Assert.Null(f.Wert("SELECT Id FROM bodenproben WHERE ProbenNr='PK57'"))
        Assert.Null(f.Wert("SELECT Id FROM nmindetail WHERE FileName='A57_Nmin.pdf'"))
        Assert.Null(f.Wert("SELECT Id FROM kommunikationslog WHERE Datei='A57_PK.pdf'"))
    End Sub
End Class
