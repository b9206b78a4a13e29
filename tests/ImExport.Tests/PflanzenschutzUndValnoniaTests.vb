Imports ImExport.Pflanzenschutz
Imports ImExport.Valnonia
Imports ImExport.Valnonia.Ergebnis
Imports ImExport.TorveTra

''' <summary>
''' The refreshes of the farm's plant-protection data from the shared product schema PSMittel, the
''' sprayer's pressure check, and lab orders and results of several plantings or PDFs.
''' </summary>
Public Class PflanzenschutzUndValnoniaTests
    Inherits DatenbankTest

    ''' <summary>
    ''' Checks against the farm's test database that PSautoUpdate copies a server indication's
    ''' Aufwand into the farm and brings in the server's culture assignments of local indications.
    ''' It checks that VmSpruehGeraet accepts a maximum pressure of 3000, and that a planting with
    ''' two sets yields two lab orders. It also checks that BOLAPeinlesen hands back the PK PDF of a
    ''' soil sample whose file list puts the Nmin PDF first. LokaleIndikation and Bestellung set up
    ''' the data and the sample choice these tests need.
    ''' </summary>
    Public Sub New(fixture As DatenbankFixture)
        MyBase.New(fixture)
    End Sub

    ''' <summary>A product of the official list with one indication, saved on the farm.</summary>
    Private Function LokaleIndikation(aufwand As String) As Betriebsmittel.PsIndikation
        ' The PSMittel tables copy the structure of the farm's tables, so the server rows inserted
        ' later fit the same columns; IF NOT EXISTS lets every test reuse them.
        Dim db = "DB" & DatenbankFixture.Betrieb
        DatenbankFixture.Ausfuehren("CREATE DATABASE IF NOT EXISTS PSMittel")
        For Each t In {"psmittel", "psindikation", "pswirkstoffgehalte", "pswirkstoffe", "kulturzo", "psauflagenzuordnung", "kontakt", "settings"}
            DatenbankFixture.Ausfuehren($"CREATE TABLE IF NOT EXISTS PSMittel.{t} LIKE {db}.{t}")
        Next
        Dim mittel As New Betriebsmittel.PsMittel(f.Daten.Betriebsmittel.Pflanzenschutzmittel) With {.Name = "Lauchmittel", .PSNummer = "024712-00", .AusPSMListe = True}
        mittel.CreateNewId()
        Dim indi As New Betriebsmittel.PsIndikation(f.Daten.Betriebsmittel.PSIndikationen) With {.PSmittel = mittel, .Name = "Porree: Rost", .Aufwand = aufwand, .AusPSMliste = True}
        indi.CreateNewId()
        mittel.Indikationen.Add(indi)
        ' Saved so the server rows inserted by the tests can refer to the same ids.
        f.Daten.Query(mittel.Speichern(False, True), True)
        Return indi
    End Function

    <Fact>
    Public Sub Aufwand_des_Servers_wird_beim_Indikationsabgleich_gespeichert()
        Dim indi = LokaleIndikation("l§1§§§§l")
        ' The server row keeps the local Id but has Aufwand l§2§§§§l instead of l§1§§§§l, so only
        ' a copied value can satisfy the assert.
        DatenbankFixture.Ausfuehren($"INSERT INTO PSMittel.psindikation (Id, PSmittel, Name, Aufwand, AusPSMliste) VALUES ('{indi.Id}', '{indi.PSmittel.Id}', 'Porree: Rost', 'l§2§§§§l', 1)")

        Call New PSautoUpdate().IndikationReCall()

        Assert.Equal("l§2§§§§l", f.Wert($"SELECT Aufwand FROM psindikation WHERE Id='{indi.Id}'"))
    End Sub

    <Fact>
    Public Sub Kulturzuordnungen_der_lokalen_Indikationen_werden_nachgeladen()
        Dim indi = LokaleIndikation("l§1§§§§l")
        Dim kz = Guid.NewGuid
        ' Only the server's kulturzo holds this row, and it points at the local indication's Id,
        ' so the recall must bring it into the farm's kulturzo.
        DatenbankFixture.Ausfuehren($"INSERT INTO PSMittel.kulturzo (Id, PSKultur, Ausschluss, Indikation) VALUES ('{kz}', 'ALLPO', 0, '{indi.Id}')")

        Call New PSautoUpdate().IndikationenRecallAsync()

        Assert.Equal(indi.Id.ToString, f.Wert($"SELECT Indikation FROM kulturzo WHERE Id='{kz}'"))
    End Sub

    <Fact>
    Public Sub Druck_von_drei_bar_ist_gueltig()
        Dim geraet As New VmSpruehGeraet With {.GeraeteConfig = New Inovel.SprayTools.Web.Model.DeviceConfiguration With {.MaxPressure = 3000}}
        ' The indexer returns the error text for the named property; an empty string means the
        ' value passes.
        Assert.Equal("", geraet("MaxDruck"))
    End Sub

    ''' <summary>Every planting offered, each as a soil sample with a P, K, Mg analysis.</summary>
    Private Class Bestellung
        Inherits BOLAPerstellen
        ''' <summary>
        ''' Single throws unless exactly one list is offered; returning True stands for a confirmed
        ''' choice, with no dialog shown.
        ''' </summary>
        Protected Overrides Function ProbenwahlZeigen() As Boolean
            For Each probe In ProbenListe.Single.ProbenListe
                probe.ProbenArt = ValnoniaProbenArt.Bodenprobe
                probe.Bodenanalyse = True
                probe.PKMG = True
            Next
            Return True
        End Function
    End Class

    <Fact>
    Public Sub Zwei_Saetze_eines_Schlags_bekommen_zwei_Auftragsnummern()
        ' Only a culture that has a lab counterpart and is not a container is picked.
        Dim kultur = f.Daten.Grunddaten.Kulturen.KulturListe.Values.First(Function(k) k.ValnoniaKultur IsNot Nothing AndAlso Not k.IstContainer)
        Dim schlag = f.NeuerSchlag("Lindenacker", 54)
        schlag.Vorkultur = schlag.Hauptkultur
        schlag.Hauptkultur = kultur
        schlag.Satzanbau = True
        ' A fresh list, so the two sets added below are the field's only ones.
        schlag.SatzListe = New ObjectModel.ObservableCollection(Of GrundDaten.Saetze.Satz)
        f.Daten.Query(schlag.Speichern(False, True), True)
        For Each name In {"Satz 1", "Satz 2"}
            Dim satz As New GrundDaten.Saetze.Satz(f.Daten.Grunddaten.SatzDaten) With {.Schlag = schlag, .Name = name, .Kultur = kultur}
            satz.CreateNewId()
            schlag.SatzListe.Add(satz)
            f.Daten.Query(satz.Speichern(False, True), True)
        Next
        ' Errors are dropped so the order runs without a window; the returned value and the log
        ' decide the test.
        Dim h As Daten.RaisErrorEventHandler = Sub(ex, wo, r) Return
        Assert.True(f.ProbeBeimLaborBestellen(New Bestellung(), schlag, h))
        ' Two distinct files in the communication log for the field mean each set got its own
        ' order.
        Assert.Equal(2L, CLng(f.Wert($"SELECT COUNT(DISTINCT Datei) FROM kommunikationslog WHERE Schlag='{schlag.Id}'")))
    End Sub

    <Fact>
    Public Sub Bodenprobe_bekommt_ihr_PK_PDF_auch_hinter_dem_Nmin_PDF()
        ' The current year goes into the order number and into the sample and analysis dates of
        ' the result.
        Dim j = Now.Year
        f.NeuerSchlag("Lindenweg", 56)
        Dim ordner = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "valnonia_" & Guid.NewGuid.ToString("N"))).FullName
        Dim leser As New BOLAPeinlesen With {.FilePath = ordner}
        Dim ergebnis = "{""Version"":""1"",""Kopf"":{""AuftragsNr"":""" & j & "0314-56-0-0""}," &
            """Nmin"":{""AnalyseNrNmin"":""N56"",""ProbeDatum"":""14.03." & j & """,""AnalyseDatumNmin"":""14.03." & j & """}," &
            """PK"":{""AnalyseNrPK"":""PK56"",""ProbeDatum"":""14.03." & j & """,""Bodenart0-30cm"":""S""}," &
            """Elemente"":[{""Element"":""Nmin"",""0-30cm"":30}]}"
        ' The file list names the Nmin PDF before the PK PDF.
        For Each dname In {"C56.json", "C56_Nmin.pdf", "C56_PK.pdf"}
            IO.File.WriteAllText(IO.Path.Combine(ordner, dname), If(dname.EndsWith(".json"), ergebnis, "%PDF"), Text.Encoding.GetEncoding("ISO-8859-1"))
            leser.FileList.Add(dname)
        Next

        Dim erledigt = leser.ReadProbe(IO.Path.Combine(ordner, "C56.json"))

        ' ReadProbe returns the files it handled; the PK PDF must come before the Nmin PDF, though
        ' it follows it in the list.
        Assert.Equal({"C56.json", "C56_PK.pdf", "C56_Nmin.pdf"}, erledigt)
    End Sub
End Class
