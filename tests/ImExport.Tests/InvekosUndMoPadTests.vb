Imports ImExport.Invekos
Imports ImExport.LiviningLogic

''' <summary>
''' Subsidy-application files read into fields and parcels (Sachsen shape header, KML outlines,
''' NRW field register, RLP parcel list), and field outlines sent to a MoPad.
''' </summary>
Public Class InvekosUndMoPadTests
    Inherits DatenbankTest

    Public Sub New(fixture As DatenbankFixture)
        MyBase.New(fixture)
    End Sub

    Private Shared Function Ordner() As String
        ' Each call creates a new, uniquely named folder, so files from different tests never
        ' meet.
        Return IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "invekos_" & Guid.NewGuid.ToString("N"))).FullName
    End Function

    <Fact>
    Public Sub Sachsen_ohne_Namensspalte_liest_den_Namen_aus_keiner_Spalte()
        Dim format As New Import_Sachsen
        ' Column names as they occur in the shape header, with SCHLAG at index 4.
        format.SpaltenZuordnen({"BNR", "ERZCODE", "EXCHANGE_I", "JAHR", "SCHLAG"})
        ' Column 0 holds the farm number, not a field name.
        Assert.Equal(-1, format.Name)
        Assert.Equal(4, format.Nummer)
    End Sub

    <Fact>
    Public Sub KML_mit_grossgeschriebener_Endung_wird_als_KML_gelesen()
        Dim pfad = IO.Path.Combine(Ordner(), "Felder.KML")
        IO.File.WriteAllText(pfad, "<?xml version=""1.0"" encoding=""utf-8""?><kml xmlns=""http://www.opengis.net/kml/2.2""><Document>" &
            "<Schema name=""Felder"" id=""Felder""><SimpleField name=""name"" type=""string""/></Schema>" &
            "<Placemark><ExtendedData><SchemaData schemaUrl=""#Felder""><SimpleData name=""name"">Hofkoppel</SimpleData></SchemaData></ExtendedData>" &
            "<Polygon><outerBoundaryIs><LinearRing><coordinates>13.1,52.4 13.2,52.4 13.2,52.5 13.1,52.4</coordinates></LinearRing></outerBoundaryIs></Polygon></Placemark>" &
            "</Document></kml>")

        ' The file ends in upper-case .KML and must still be read as KML.
        Dim umrisse = New OGRreader().OGR_Lesen(pfad, New Import_GoogleKMZ)

        ' The outline's coordinate text comes back keyed by the name from SimpleData.
        Assert.Equal("13.1,52.4 13.2,52.4 13.2,52.5 13.1,52.4", Assert.Single(umrisse, Function(u) u.Key = "Hofkoppel").Value)
    End Sub

    <Fact>
    Public Sub MoPad_bekommt_Schlagnamen_mit_Sonderzeichen_als_gueltiges_XML()
        ' A local endpoint stands in for the device. Its Url becomes the address the guidance
        ' sends to, and it records each request.
        Using geraet As New Loopback("ok 1")
            MoPadFuehrung.BasisUrl = geraet.Url
            ' The field name holds &, < and >, which must be escaped in the XML.
            Dim s = f.NeuerSchlag("Hof & <Wiese>", 9601)
            s.GeoDaten = New GrundDaten.GeoDaten.GeoData(f.Daten.Grunddaten.GeoDaten) With {.GData = "7.1,50.1,0 7.2,50.1,0 7.2,50.2,0"}
            s.GeoDaten.CreateNewId()
            f.Daten.Query(s.GeoDaten.Speichern(False, True), True)
            Dim sb As New Buchen.Sammelbuchung(f.Daten.Buchungen.Sammelbuchungen) With {.Bereich = Buchen.BuchungsBereich.Mechanisch}
            sb.CreateNewId()
            Dim z As New Buchen.BuchungsZuordnung(f.Daten.Buchungen.BuchungsZuordnungen) With {.Schlag = s, .Sammelbuchung = sb}
            z.CreateNewId()
            sb.Zuordnungen.Add(z)
            Dim terminal As New GrundDaten.Terminals.Terminal(f.Daten.Grunddaten.Terminal) With {.GeraeteTyp = GrundDaten.GeraeteTypen.MoPad, .Kennung = "G17"}

            Call New MoPadFuehrung().MoPadDirekt(sb, terminal)

            ' The form field polygons of the single request has to parse once it is wrapped in a
            ' root element.
            Dim plan = Web.HttpUtility.ParseQueryString(Assert.Single(geraet.Anfragen).Inhalt)("polygons")
            ' The name attribute must read back unescaped.
            Assert.Equal("Hof & <Wiese>", XDocument.Parse("<plan>" & plan & "</plan>").Root.Element("Polygon").@name)
        End Using
    End Sub

    <Fact>
    Public Sub NRW_Flaechenverzeichnis_gibt_auch_dem_ersten_Schlag_seine_Kultur()
        ' Picks a crop with an application code above 0, other than 219.
        Dim kultur = f.Daten.Grunddaten.Kulturen.KulturListe.Values.First(Function(k) k.AntragsCode > 0 AndAlso k.AntragsCode <> 219)
        ' The import takes the first crop carrying the code.
        kultur = f.Daten.Grunddaten.Kulturen.KulturListe.Values.First(Function(k) k.AntragsCode = kultur.AntragsCode)
        Dim s = f.NeuerSchlag("Erster Schlag", 9701)
        Dim pfad = IO.Path.Combine(Ordner(), "Flächenverzeichnis.xml")
        ' One field block for the field's harvest year, with code and field number 9701 matching
        ' the field made above.
        IO.File.WriteAllText(pfad, $"<flaechenverzeichnis><feldblock><antragsjahr>{s.Erntejahr}</antragsjahr><nettoflaeche>25000</nettoflaeche>" &
            $"<nutzungaj><code>{kultur.AntragsCode}</code></nutzungaj><schlag><nummer>9701</nummer><bezeichnung>Erster Schlag</bezeichnung></schlag>" &
            "</feldblock></flaechenverzeichnis>")

        ' Setting Jahr and Datei is all the test does, and the assertion expects the import to
        ' have run by then.
        Dim nrw As New POST_NRWxml With {.Jahr = s.Erntejahr, .Datei = pfad}

        ' Same instance, not just an equal name, is expected as the field's main crop.
        Assert.Same(kultur, s.Hauptkultur)
    End Sub

    <Fact>
    Public Sub RLP_Flurstuecksliste_mit_Leerzeile_am_Ende_wird_gespeichert()
        Dim s = f.NeuerSchlag("Rlp Schlag", 9801)
        Dim pfad = IO.Path.Combine(Ordner(), "Antragsflurstuecke.csv")
        ' The list ends in an empty line after the only parcel row.
        IO.File.WriteAllText(pfad, "Schlag;Gemarkung;GemNr;Name;Flur;Nr;Unter;Flaeche;Code;Nutzflaeche;x;Erosion;N;P;FLIK" & vbCrLf &
            "9801;Testgemarkung;7981;FS Rlp 9801;2;345;0;12500;001;12500;x;ccW1;J;N;DERPLI0000001" & vbCrLf & vbCrLf)

        Dim rlp As New POST_RLPcsv With {.Jahr = s.Erntejahr, .Datei = pfad}

        ' The Flaeche value 12500 is expected as 12500 / 10000 = 1.25.
        Assert.Equal(1.25, CDbl(f.Wert("SELECT KatasterFlaeche FROM flurstueck WHERE Name='FS Rlp 9801'")))
    End Sub
End Class
