Imports ImExport.Invekos

''' <summary>
''' Outlines read from the converted application file, keyed by the file's id columns.
''' </summary>
Public Class OGRreaderTests
    Inherits DatenbankTest

    ''' <summary>
    ''' Calls the private KMLlesen through reflection on a KML file in the temp folder, with
    ''' Import_Austria told that FSNR and SLNR are the id columns. The two placemarks carry the id
    ''' pairs 12/13 and 13/3. The result must hold both coordinate strings, 1,1 and then 2,2, so
    ''' neither outline replaced the other under one key.
    ''' </summary>
    Public Sub New(fixture As DatenbankFixture)
        MyBase.New(fixture)
    End Sub

    <Fact>
    Public Sub Zwei_IDs_mit_zweistelliger_Schlagnummer_bleiben_getrennt()
        Dim format As New Import_Austria
        format.SpaltenZuordnen({"FSNR", "SLNR"})
        Dim pfad = IO.Path.Combine(IO.Path.GetTempPath(), "ogr_" & Guid.NewGuid.ToString("N") & ".xml")
        Dim umriss = Function(fs As String, sl As String, c As String) $"<Placemark><ExtendedData><SchemaData><SimpleData name=""FSNR"">{fs}</SimpleData>" &
            $"<SimpleData name=""SLNR"">{sl}</SimpleData></SchemaData></ExtendedData><Polygon><coordinates>{c}</coordinates></Polygon></Placemark>"
        IO.File.WriteAllText(pfad, "<kml><Document><Schema name=""a""/>" & umriss("12", "13", "1,1") & umriss("13", "3", "2,2") & "</Document></kml>")

        Dim lesen = GetType(OGRreader).GetMethod("KMLlesen", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim umrisse As IDictionary(Of String, String) = lesen.Invoke(New OGRreader, {pfad, format})

        Assert.Equal({"1,1", "2,2"}, umrisse.Values)
    End Sub
End Class
