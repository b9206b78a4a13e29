Imports ImExport.ISOXML
Imports ImExport.LiviningLogic

''' <summary>
''' A booking written as ISO 11783 task data for a terminal: as a cloud zip, into a folder (USB), or
''' sent to a MoPad device.
''' </summary>
Public Class TaskWriterTests
    Inherits DatenbankTest

    Public Sub New(fixture As DatenbankFixture)
        MyBase.New(fixture)
    End Sub

    ''' <summary>The folder export with the folder chosen (the program asks the user).</summary>
    Private Class OrdnerWriter
        Inherits TaskWriter
        ''' <summary>
        ''' Each writer instance creates its own empty temp folder once, when it is constructed. A
        ''' 32-digit GUID keeps parallel or repeated runs apart. Tests read the export back from
        ''' this same field, so they must keep using that same writer instance.
        ''' </summary>
        Public Ordner As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "usb_" & Guid.NewGuid.ToString("N"))).FullName
        ''' <summary>
        ''' Every export of one OrdnerWriter goes into the same folder. The second-order test
        ''' depends on this, because it exports twice and then reads the combined result.
        ''' </summary>
        Protected Overrides Function GetPath() As String
            Return Ordner
        End Function
    End Class

    ''' <summary>
    ''' Builds a booking with one BuchungsZuordnung per field, in argument order, so Zuordnungen(0)
    ''' belongs to the first field passed. With no fields it has no assignments.
    ''' </summary>
    Private Function Buchung(ParamArray schlaege() As GrundDaten.Schlaege.Schlag) As Buchen.Sammelbuchung
        ' Mechanisch is only the starting area. The product-group and tank-mix tests change
        ' Bereich afterwards, before the booking's details are added.
        Dim sb As New Buchen.Sammelbuchung(f.Daten.Buchungen.Sammelbuchungen) With {.Bereich = Buchen.BuchungsBereich.Mechanisch}
        sb.CreateNewId()
        For Each s In schlaege
            ' Each assignment points both to its field and back to the booking it is added to.
            Dim z As New Buchen.BuchungsZuordnung(f.Daten.Buchungen.BuchungsZuordnungen) With {.Schlag = s, .Sammelbuchung = sb}
            z.CreateNewId()
            sb.Zuordnungen.Add(z)
        Next
        Return sb
    End Function

    ''' <summary>
    ''' The geometry string is a list of space-separated triples of comma-separated numbers. Whether
    ''' the ring is closed depends on whether the last triple repeats the first: the cloud and MoPad
    ''' fields here leave it open, the folder fields close it.
    ''' </summary>
    Private Function Schlag(name As String, nr As Integer, gdata As String) As GrundDaten.Schlaege.Schlag
        Dim s = f.NeuerSchlag(name, nr)
        s.GeoDaten = New GrundDaten.GeoDaten.GeoData(f.Daten.Grunddaten.GeoDaten) With {.GData = gdata}
        s.GeoDaten.CreateNewId()
        ' The new geometry's save statement runs before the field is returned, so the field
        ' already carries stored geometry when an export starts.
        f.Daten.Query(s.GeoDaten.Speichern(False, True), True)
        Return s
    End Function

    ''' <summary>
    ''' The device type picks the way out: AgriRouter raises SendToAgrirouter, USBstick writes into
    ''' GetPath, MoPad posts to MoPadFuehrung. The Kennung "G17" comes back as gid in the MoPad
    ''' plan.
    ''' </summary>
    Private Function Terminal(typ As GrundDaten.GeraeteTypen) As GrundDaten.Terminals.Terminal
        Dim t As New GrundDaten.Terminals.Terminal(f.Daten.Grunddaten.Terminal) With {.GeraeteTyp = typ, .Kennung = "G17"}
        t.CreateNewId()
        Return t
    End Function

    <Fact>
    Public Sub Cloud_Zip_mit_Kontur_und_geschlossenem_Ring_fuer_Version_3()
        ' A plain TaskWriter is enough here, because the cloud export hands its zip to the
        ' SendToAgrirouter event instead of a chosen folder.
        Dim writer As New TaskWriter
        Dim gesendet As (Endpunkt As String, Datei As String)
        ' The lambda copies the endpoint and the file path out of the event. If the event is never
        ' raised, the tuple keeps its default Nothing values and the asserts below fail.
        AddHandler writer.SendToAgrirouter, Sub(e, d) gesendet = (e, d)
        Dim cloud = Terminal(GrundDaten.GeraeteTypen.AgriRouter)

        ' Three triples go in, an open ring. The extra True together with version "3.3" is the
        ' only difference from the folder tests, and the empty TSK check below shows no tasks are
        ' written.
        Assert.True(writer.AuftragToTask(Buchung(Schlag("Lindenacker", 61, "8.1,49.1,0 8.2,49.1,0 8.2,49.2,0")), cloud, "3.3", True))

        Assert.Equal(cloud.Id.ToString, gesendet.Endpunkt)
        Assert.EndsWith("_TASKDATA.ZIP", gesendet.Datei)
        Using zip = IO.Compression.ZipFile.OpenRead(gesendet.Datei)
            ' Slashes are normalised so the zip entry is found whichever separator the archive
            ' used.
            Dim eintrag = zip.Entries.Single(Function(e) e.FullName.Replace("\", "/") = "TASKDATA/TASKDATA.XML")
            Dim xml = XDocument.Load(eintrag.Open())
            ' VersionMajor carries only the part before the dot of "3.3".
            Assert.Equal("3", xml.Root.@VersionMajor)
            Dim pfd = xml.Root.Elements("PFD").Single
            Assert.Equal("Lindenacker", pfd.@C)
            Assert.Equal("25000", pfd.@D)
            ' Version 3 closes the ring: the first point is repeated at the end.
            Assert.Equal({"8.1", "8.2", "8.2", "8.1"}, pfd.Descendants("PNT").Select(Function(p) p.@D))
            ' A contour export has no tasks.
            Assert.Empty(xml.Root.Elements("TSK"))
        End Using
    End Sub

    <Fact>
    Public Sub Ordner_mit_Auftrag_und_Linkliste_fuer_Version_4()
        ' OrdnerWriter exposes the folder, so the files can be loaded again from writer.Ordner.
        Dim writer As New OrdnerWriter
        Dim a = Schlag("Mühlweg", 62, "9.1,48.1,0 9.2,48.1,0 9.2,48.2,0 9.1,48.1,0")
        Dim b = Schlag("Steinriegel", 63, "9.3,48.1,0 9.4,48.1,0 9.4,48.2,0 9.3,48.1,0")
        Dim sb = Buchung(a, b)

        ' Version "4.2" without the extra flag gives a task export with a link list.
        writer.AuftragToTask(sb, Terminal(GrundDaten.GeraeteTypen.USBstick), "4.2")

        Dim xml = XDocument.Load(IO.Path.Combine(writer.Ordner, "TASKDATA", "TASKDATA.XML"))
        Assert.Equal("LINKLIST.XML", xml.Root.Element("AFE").@A)
        ' One TSK per assignment, named by its field, in booking order: Mühlweg before
        ' Steinriegel.
        Assert.Equal({"Mühlweg", "Steinriegel"}, xml.Root.Elements("TSK").Select(Function(t) t.@B))
        ' Each task names its field; the link list leads from the task back to the booking's assignment.
        Dim tsk = xml.Root.Elements("TSK").First
        ' A task's E attribute holds the A id of its PFD.
        Assert.Equal(tsk.@E, xml.Root.Elements("PFD").First(Function(p) p.@C = "Mühlweg").@A)
        Dim links = XDocument.Load(IO.Path.Combine(writer.Ordner, "TASKDATA", "LINKLIST.XML"))
        ' The LNK keyed by the task id must exist exactly once, and its B is the Id of the first
        ' assignment, not the field's.
        Assert.Equal(sb.Zuordnungen(0).Id.ToString, links.Descendants("LNK").Single(Function(l) l.@A = tsk.@A).@B)
    End Sub

    <Fact>
    Public Sub Zweiter_Auftrag_desselben_Writers_hat_den_Schlag_in_der_Linkliste()
        ' Both orders below use this one writer and therefore the same folder.
        Dim writer As New OrdnerWriter
        Dim s = Schlag("Hohlweg", 65, "9.5,48.1,0 9.6,48.1,0 9.6,48.2,0 9.5,48.1,0")
        writer.AuftragToTask(Buchung(s), Terminal(GrundDaten.GeraeteTypen.USBstick), "4.2")

        ' The second booking is new but uses the same field. The asserts read the files as they
        ' stand after this second export.
        writer.AuftragToTask(Buchung(s), Terminal(GrundDaten.GeraeteTypen.USBstick), "4.2")

        Dim pfd = XDocument.Load(IO.Path.Combine(writer.Ordner, "TASKDATA", "TASKDATA.XML")).Root.Element("PFD").@A
        Dim links = XDocument.Load(IO.Path.Combine(writer.Ordner, "TASKDATA", "LINKLIST.XML"))
        ' Unlike a task link, a PFD's LNK carries the field's own Id in B.
        Assert.Equal(s.Id.ToString, links.Descendants("LNK").Single(Function(l) l.@A = pfd).@B)
    End Sub

    <Fact>
    Public Sub Zwei_Sorten_einer_Kulturgruppe_geben_eine_Produktgruppe()
        Dim writer As New OrdnerWriter
        Dim s = Schlag("Kirchacker", 66, "9.7,48.1,0 9.8,48.1,0 9.8,48.2,0 9.7,48.1,0")
        Dim sb = Buchung(s)
        ' In the Bestellung area the details are seed varieties.
        sb.Bereich = Buchen.BuchungsBereich.Bestellung
        For Each name In {"Sorte Anna", "Sorte Berta"}
            ' Both varieties take the Kulturgruppe of the field's main crop, which is what makes
            ' them share a group.
            Dim sorte As New Datenmodel.Betriebsmittel.Sorten.Sorte(f.Daten.Betriebsmittel.Saatgut) With {.Name = name, .KulturGruppe = s.Hauptkultur.Kulturgruppe}
            sorte.CreateNewId()
            sb.Details.Add(New Buchen.BeDetail(Buchen.BEDetails.Instance(Nothing)) With {.Mittel = sorte, .GrundMenge = 150})
        Next

        writer.AuftragToTask(sb, Terminal(GrundDaten.GeraeteTypen.USBstick), "4.2")

        Dim xml = XDocument.Load(IO.Path.Combine(writer.Ordner, "TASKDATA", "TASKDATA.XML"))
        Dim pgp = Assert.Single(xml.Root.Elements("PGP"))
        ' Exactly two PDT elements are expected, and the C of each points at the single PGP.
        Assert.Equal({pgp.@A, pgp.@A}, xml.Root.Elements("PDT").Select(Function(p) p.@C))
    End Sub

    <Fact>
    Public Sub Zwei_Mineralduenger_geben_eine_Produktgruppe()
        Dim writer As New OrdnerWriter
        Dim s = Schlag("Talwiese", 67, "9.9,48.1,0 10.0,48.1,0 10.0,48.2,0 9.9,48.1,0")
        Dim sb = Buchung(s)
        ' In the Mineraldüngung area the details are mineral fertilisers, each dosed in kg.
        sb.Bereich = Buchen.BuchungsBereich.Mineraldüngung
        For Each name In {"KAS 27", "Kornkali"}
            Dim md As New Datenmodel.Betriebsmittel.MineralDuenger(f.Daten.Betriebsmittel.Mineralduenger) With {.Name = name, .DosierEH = f.Daten.Stammdaten.DosierEH.getEinheit("kg")}
            md.CreateNewId()
            sb.Details.Add(New Buchen.MdDetail(Buchen.MDDetails.Instance(Nothing)) With {.Mittel = md, .GrundMenge = 200})
        Next

        writer.AuftragToTask(sb, Terminal(GrundDaten.GeraeteTypen.USBstick), "4.2")

        Dim xml = XDocument.Load(IO.Path.Combine(writer.Ordner, "TASKDATA", "TASKDATA.XML"))
        Dim pgp = Assert.Single(xml.Root.Elements("PGP"))
        ' The two fertilisers must likewise end up as two PDTs under one PGP.
        Assert.Equal({pgp.@A, pgp.@A}, xml.Root.Elements("PDT").Select(Function(p) p.@C))
    End Sub

    <Fact>
    Public Sub Pflanzenschutzauftrag_bekommt_die_Tankmischung()
        Dim writer As New OrdnerWriter
        Dim s = Schlag("Hanglage", 68, "10.1,48.1,0 10.2,48.1,0 10.2,48.2,0 10.1,48.1,0")
        Dim sb = Buchung(s)
        sb.Bereich = Buchen.BuchungsBereich.Pflanzenschutz
        Dim l = f.Daten.Stammdaten.DosierEH.getEinheit("l")
        ' The spray-liquid detail is a PSRahmenDetail of 300 l whose product gets no id of its
        ' own. The fungicide below is a real PsMittel with an id.
        sb.Details.Add(New Buchen.PSRahmenDetail(Nothing) With {.Mittel = New Datenmodel.Betriebsmittel.BetriebsmittelElementMaster With {.Name = "Spritzbrühe", .DosierEH = l}, .GrundMenge = 300})
        Dim fungizid As New Datenmodel.Betriebsmittel.PsMittel(f.Daten.Betriebsmittel.Pflanzenschutzmittel) With {.Name = "Fungizid X", .DosierEH = l}
        fungizid.CreateNewId()
        sb.Details.Add(New Buchen.PsDetail(Nothing) With {.Mittel = fungizid, .GrundMenge = 2})

        writer.AuftragToTask(sb, Terminal(GrundDaten.GeraeteTypen.USBstick), "4.2")

        Dim xml = XDocument.Load(IO.Path.Combine(writer.Ordner, "TASKDATA", "TASKDATA.XML"))
        ' The tank mix is looked up by the fixed id PDT100, and exactly one PDT may carry it.
        Dim mischung = xml.Root.Elements("PDT").Single(Function(p) p.@A = "PDT100")
        ' The mix has exactly one PRN entry, and it refers to the fungicide's PDT.
        Assert.Equal(xml.Root.Elements("PDT").Single(Function(p) p.@B = "Fungizid X").@A, Assert.Single(mischung.Elements("PRN")).@A)
    End Sub

    <Fact>
    Public Sub MoPad_bekommt_die_Schlagumrisse_als_Einsatzplan()
        ' Loopback answers every request with "ok 1" and records each one. Using stops it at the
        ' end of the test.
        Using geraet As New Loopback("ok 1")
            ' BasisUrl is shared, so setting it sends this export's HTTP request to the local
            ' responder.
            MoPadFuehrung.BasisUrl = geraet.Url
            Dim s = Schlag("Kapellenfeld", 64, "7.1,50.1,0 7.2,50.1,0 7.2,50.2,0")
            Call New TaskWriter().AuftragToTask(Buchung(s), Terminal(GrundDaten.GeraeteTypen.MoPad), "4.2")

            ' Exactly one request is expected for one field.
            Dim anfrage = Assert.Single(geraet.Anfragen)
            Assert.Equal("/einsatzplan.htm", anfrage.Pfad)
            ' The body is read as URL-encoded form data, and the plan sits in its polygons field.
            Dim plan = Web.HttpUtility.ParseQueryString(anfrage.Inhalt)("polygons")
            Assert.Contains("name =""Kapellenfeld""", plan)
            Assert.Contains("gid=""G17""", plan)
            ' The triples reach the device as given, with the open ring left open.
            Assert.Contains("7.1,50.1,0 7.2,50.1,0 7.2,50.2,0", plan)
            ' The field's geometry got the next free device id.
            Assert.True(s.GeoDaten.GeoID > 10000)
        End Using
    End Sub
End Class
