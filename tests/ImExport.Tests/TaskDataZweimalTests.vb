Imports ImExport.ISOXML.Lesen

''' <summary>
''' Task data without a link list, read in the background a second time, is not booked again.
''' </summary>
Public Class TaskDataZweimalTests
    Inherits DatenbankTest

    Public Sub New(fixture As DatenbankFixture)
        MyBase.New(fixture)
    End Sub

    <Fact>
    Public Sub Dieselben_Auftragsdaten_werden_einmal_gebucht()
        Dim schlag = f.NeuerSchlag("Bachwiese", 82)
        schlag.GeoDaten = New GrundDaten.GeoDaten.GeoData(f.Daten.Grunddaten.GeoDaten) With {.GData = "9.1,50.1,0 9.2,50.1,0 9.2,50.2,0 9.1,50.2,0"}
        schlag.GeoDaten.CreateNewId()
        f.Daten.Query(schlag.GeoDaten.Speichern(False, True), True)
        f.Daten.Grunddaten.Schlaege.TrackingSchlaege = Nothing
        ' A known spreader (device class 5), used alone for mineral fertilising.
        Dim iso As New GrundDaten.MaschinenISOxml.MaschineISOxml(f.Daten.Grunddaten.MaschinenISOxml) With {.ClientName = "A00A000000000002", .Name = "Streuer 2"}
        iso.CreateNewId()
        Dim kombi As New GrundDaten.MaschinenKombinationen.MaschinenKombi(f.Daten.Grunddaten.MaschinenKombinationen) With {.Name = "Streuer 2 solo", .Einsatzbereich = f.Daten.Stammdaten.Einsatzbereich.GetElement(4)}
        kombi.CreateNewId()
        Dim solo As New GrundDaten.MaschinenISOsolo.MaschineISOsolo(f.Daten.Grunddaten.MaschinenISOsolo) With {.ISOMaschine = iso, .MaschinenKombiation = kombi}
        solo.CreateNewId()
        For Each r In New DatenElemetMaster() {iso, kombi, solo}
            f.Daten.Query(r.Speichern(False, True), True)
        Next

        Dim ordner = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "terminal_" & Guid.NewGuid.ToString("N"))).FullName
        Dim taskdata = IO.Path.Combine(ordner, "TASKDATA.XML")
        IO.File.WriteAllText(taskdata,
            "<ISO11783_TaskData VersionMajor=""4"" VersionMinor=""2"" DataTransferOrigin=""2"">" &
            "<DVC A=""DVC1"" B=""Streuer 2"" D=""A00A000000000002""><DET A=""DET1"" B=""1"" C=""1"" D=""Streuer"" E=""0"" F=""0""/>" &
            "<DPD A=""1"" B=""008D"" D=""1"" E=""Status""/><DPD A=""2"" B=""0074"" D=""1"" E=""Fläche""/><DPD A=""3"" B=""0051"" D=""1"" E=""Menge""/></DVC>" &
            "<TSK A=""TSK1"" B=""Bachwiese"" G=""4""><DAN A=""A00A000000000002"" C=""DVC1""/><TLG A=""TLG00001""/></TSK></ISO11783_TaskData>")
        IO.File.WriteAllText(IO.Path.Combine(ordner, "TLG00001.xml"),
            "<TIM A="""" D=""4""><PTN A="""" B=""""/><DLV A=""008D"" C=""DET1""/><DLV A=""0074"" C=""DET1""/><DLV A=""0051"" C=""DET1""/></TIM>")
        ' Per record: time, day, latitude 50.15, longitude 9.15, operating state, area (m²), weight (kg).
        Using w As New IO.BinaryWriter(IO.File.Create(IO.Path.Combine(ordner, "TLG00001.bin")))
            For Each r In {({0, 1, 0, 0}), ({20, 1, 25000, 500}), ({30, 0, 25000, 500})}
                Dim zeit = New Date(Now.Year, 4, 2, 9, 0, 0).AddMinutes(r(0))
                w.Write(CInt(zeit.TimeOfDay.TotalMilliseconds))
                w.Write(CShort((zeit.Date - New Date(1980, 1, 1)).Days))
                w.Write(501500000)
                w.Write(91500000)
                w.Write(CByte(3))
                For i = 0 To 2
                    w.Write(CByte(i))
                    w.Write(r(i + 1))
                Next
            Next
        End Using
        Dim anzahl = Function() CLng(f.Wert($"SELECT COUNT(*) FROM buchungszuordnung WHERE Schlag='{schlag.Id}'"))

        Call New TaskDataAnalyse With {.TaskDataPfad = taskdata}.StartBackGroundReader(taskdata)
        Dim bis = Now.AddSeconds(60)
        While anzahl() = 0 AndAlso Now < bis
            Threading.Thread.Sleep(100)
        End While
        Assert.Equal(1L, anzahl())
        Dim zweite As New TaskDataAnalyse With {.TaskDataPfad = taskdata}
        zweite.StartBackGroundReader(taskdata)
        bis = Now.AddSeconds(60)
        While Not zweite.AllesAusgewertet AndAlso Now < bis
            Threading.Thread.Sleep(100)
        End While
        ' A second booking is saved right after the reading ends.
        bis = Now.AddSeconds(3)
        While anzahl() = 1 AndAlso Now < bis
            Threading.Thread.Sleep(100)
        End While

        Assert.True(zweite.AllesAusgewertet)
        Assert.Equal(1L, anzahl())
        Assert.Equal(taskdata, f.Wert($"SELECT i.DateiPfad FROM isoxmlbuchungsinfo i JOIN sammelbuchung s ON s.IsoXmlBuchungsInfo=i.Id JOIN buchungszuordnung z ON z.Sammelbuchung=s.Id WHERE z.Schlag='{schlag.Id}'"))
    End Sub
End Class
