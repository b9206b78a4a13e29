' Reads field geometries from KML, KMZ, shape or GML files into a dictionary that maps a field
' name, or two IDs joined as "a/b", to the text of its coordinates element. KML and KMZ imports go
' straight to KMLlesen, and KMZ archives are unzipped first by ReadKMZ. Other files are first
' copied to a plain name when their path has umlauts or ß. An ogr2ogr batch script, chosen from
' the import type and a usable .prj file, then converts them, and KMLlesen parses its output.
' Every call writes the shared C:\GIStools\Proflura\temp.xml and Import folder, so calls must run
' one after another.
Imports System.IO
Imports System.Xml
Imports System.Web

Namespace Invekos
''' <summary>
''' Konvertiert und Liest eine Datei mit Hilfe von ogr2ogr ein und gibt eine Dictionary zurück
''' </summary>
Public Class OGRreader

    ''' <summary>
    ''' Values are set explicitly and are not contiguous (1–16, then 22, 88, 1001, 200, 201), so
    ''' stored or compared numbers depend on these exact assignments rather than on member order.
    ''' </summary>
    Enum Länder
        SH = 1
        HH = 2
        NI = 3
        HB = 4
        NRW = 5
        HE = 6
        RLP = 7
        BW = 8
        BY = 9
        Saar = 10
        Berlin = 11
        BrandB = 12
        MVP = 13
        Sachsen = 14
        SaAnhalt = 15
        Thür = 16
        Andere = 22
        Helm = 88
        JD = 1001 'John Deere
        AT = 200 'Salzburg
        AT2 = 201 'Tirol,Vorarlberg
    End Enum

    ''' <summary>
    ''' Set once in the constructor, so it reflects whether the script existed when the object was
    ''' created, not at the time of a later import.
    ''' </summary>
    Private OGR2OGR_Exist As Boolean

    ''' <summary>
    ''' Only the plain ogr2ogr.bat is checked; the BB, KML and AT script variants used by OGR_Lesen
    ''' are not.
    ''' </summary>
    Public Sub New()
        Dim batDatei As New FileInfo("C:\GIStools\Proflura\bin\ogr2ogr.bat")
        OGR2OGR_Exist = batDatei.Exists
    End Sub

    ReadOnly Property OGR_Installiert As Boolean
        Get
            Return OGR2OGR_Exist
        End Get
    End Property

    ''' <summary>
    ''' Funktion zum Lesen einer NeueFlächeDaten aus Shp-Datein
    ''' </summary>
    ''' <param name="Pfad">Pfad der NeueFlächeDaten enthält (Dateiname mit *.shp)</param>
    ''' <param name="FormatInfo">Enthält die Informationen cwie der Wert abgelegt ist</param>
    ''' <returns>Dictionary(Of Feldname, Fläche)</returns>
    Public Function OGR_Lesen(ByVal Pfad As String, ByVal FormatInfo As ImportMaster) As Dictionary(Of String, String)
        ' KML and KMZ imports skip the special-character copy and the external conversion
        ' entirely.
        If TypeOf FormatInfo Is Import_GoogleKMZ Then
            ' The extension test ignores case, so any name not ending in .kml goes to ReadKMZ
            ' and is opened as a zip archive.
            If Pfad.ToLower.EndsWith(".kml") Then Return KMLlesen(Pfad, FormatInfo) Else Return ReadKMZ(Pfad, FormatInfo)
        Else
            ' Pfad is passed ByRef; when a copy is made, every later step, including the .prj
            ' lookup and the script argument, uses C:\GIStools\Proflura\Import\Temp plus the
            ' original extension.
            SonderZeichenImDateiname(Pfad)

            ' For a path not ending in .shp, Replace usually changes nothing, so the existence
            ' check then tests the input file itself, e.g. C:\x\Feld.gml gives pfadPrj
            ' C:\x\Feld.gml.
            Dim pfadPrj = If(Pfad.ToLower.EndsWith(".shp"), System.IO.Path.ChangeExtension(Pfad, ".prj"), Pfad.Replace(".shp", ".prj"))
            Dim PrjVorhanden = System.IO.File.Exists(pfadPrj)

            ' A zero-length .prj is treated like a missing one.
            If PrjVorhanden Then
                Dim fi As New FileInfo(pfadPrj)
                If fi.Length = 0 Then PrjVorhanden = False
            End If
            Dim prs As New Process
            ' This setting is replaced by the fixed bin folder before the process starts.
            prs.StartInfo.WorkingDirectory = System.AppDomain.CurrentDomain.BaseDirectory + "\bin"
            ' Austria, Bayern and Schleswig-Holstein imports ignore any .prj;
            ' Mecklenburg-Vorpommern ignores it only when UsePrjFile is False.
            If FormatInfo.DateiTyp = ShapeTyps.Österreich Then PrjVorhanden = False
            If FormatInfo.DateiTyp = ShapeTyps.Bayern Then PrjVorhanden = False
            If FormatInfo.DateiTyp = ShapeTyps.MecklenburgVorpommern Then
                If FormatInfo.UsePrjFile = False Then
                    PrjVorhanden = False
                End If
            End If
            If FormatInfo.DateiTyp = ShapeTyps.SchleswigHolstein Then PrjVorhanden = False
            prs.StartInfo.FileName = "C:\GIStools\Proflura\bin\ogr2ogr.bat"
            If PrjVorhanden Then
                prs.StartInfo.FileName = "C:\GIStools\Proflura\bin\ogr2ogrBB.bat"
                ' The output path comes first and the input path is quoted, so a path with spaces
                ' reaches the script as one argument.
                prs.StartInfo.Arguments = "C:\GIStools\Proflura\temp.xml """ & Pfad & """"
            Else
                ' This GML branch runs only when no usable .prj counted, for example because the
                ' import type cleared the flag or the file is missing or empty.
                If Pfad.ToLower.EndsWith(".gml") Then
                    prs.StartInfo.FileName = "C:\GIStools\Proflura\bin\ogr2ogrKML.bat"
                    ' The GML script receives a third argument, a temp.shp path, after the output
                    ' and input paths.
                    prs.StartInfo.Arguments = "C:\GIStools\Proflura\temp.xml """ & Pfad & """" & " C:\GIStools\Proflura\temp.shp"
                    Dim x = prs.StartInfo.Arguments.Length
                Else
                    prs.StartInfo.FileName = "C:\GIStools\Proflura\bin\ogr2ogr.bat"

                    ' John Deere files are retagged as Hessen on the passed object itself, so they
                    ' get the Hessen arguments and the caller's FormatInfo keeps the new type
                    ' afterwards.
                    If FormatInfo.DateiTyp = ShapeTyps.JohnDeere Then FormatInfo.DateiTyp = ShapeTyps.Hessen

                    ' Most cases pass two numbers, then the output path, then the quoted input,
                    ' e.g. Niedersachsen with C:\a b\f.shp gives: 25832 4326
                    ' C:\GIStools\Proflura\temp.xml "C:\a b\f.shp". Some cases switch to a
                    ' different script with one number or none.
                    Select Case FormatInfo.DateiTyp
                        Case ShapeTyps.Niedersachsen
                            prs.StartInfo.Arguments = "25832 4326 C:\GIStools\Proflura\temp.xml """ & Pfad & """"
                        Case ShapeTyps.BadenWürttemberg
                            prs.StartInfo.FileName = "C:\GIStools\Proflura\bin\ogr2ogrBB.bat"
                            prs.StartInfo.Arguments = "C:\GIStools\Proflura\temp.xml """ & Pfad & """"
                        Case ShapeTyps.Sachsen
                            prs.StartInfo.FileName = "C:\GIStools\Proflura\bin\ogr2ogrBB.bat"
                            prs.StartInfo.Arguments = "C:\GIStools\Proflura\temp.xml """ & Pfad & """"
                        Case ShapeTyps.RheinlandPfalz
                            prs.StartInfo.Arguments = "25832 4322 C:\GIStools\Proflura\temp.xml """ & Pfad & """"
                        Case ShapeTyps.Saarland
                            prs.StartInfo.Arguments = "31466 4326 C:\GIStools\Proflura\temp.xml """ & Pfad & """"
                        Case ShapeTyps.Hessen
                            prs.StartInfo.Arguments = "25832 4326 C:\GIStools\Proflura\temp.xml """ & Pfad & """"
                        Case ShapeTyps.NordrheinWestfalen, ShapeTyps.Bayern
                            prs.StartInfo.Arguments = "25832 4326 C:\GIStools\Proflura\temp.xml """ & Pfad & """"
                        Case ShapeTyps.Brandenburg, ShapeTyps.Sachsenanhalt
                            prs.StartInfo.Arguments = "C:\GIStools\Proflura\temp.xml """ & Pfad & """"
                        Case ShapeTyps.JohnDeere
                            prs.StartInfo.FileName = "C:\GIStools\Proflura\bin\ogr2ogrBB.bat"
                            prs.StartInfo.Arguments = "31467 C:\GIStools\Proflura\temp.xml """ & Pfad & """"
                        Case ShapeTyps.SchleswigHolstein
                            prs.StartInfo.FileName = "C:\GIStools\Proflura\bin\ogr2ogrBB.bat"
                            prs.StartInfo.Arguments = "C:\GIStools\Proflura\temp.xml """ & Pfad & """"
                        Case ShapeTyps.Österreich
                            prs.StartInfo.FileName = "C:\GIStools\Proflura\bin\ogr2ogrAT.bat"
                            prs.StartInfo.Arguments = "C:\GIStools\Proflura\temp.xml """ & Pfad & """"
                            Dim y = prs.StartInfo.Arguments.Length
                        Case ShapeTyps.Helm
                            prs.StartInfo.FileName = "C:\GIStools\Proflura\bin\ogr2ogrBB.bat"
                            prs.StartInfo.Arguments = "31467 C:\GIStools\Proflura\temp.xml """ & Pfad & """"
                        ' Any type not listed, including types without their own case, takes these
                        ' two numbers.
                        Case Else
                            prs.StartInfo.Arguments = "31468 4326 C:\GIStools\Proflura\temp.xml """ & Pfad & """"
                    End Select
                End If
            End If
            'Ausführen der .BAT Datei
            prs.StartInfo.CreateNoWindow = False
            ' The script is started directly rather than through the shell, with its console
            ' window shown.
            prs.StartInfo.UseShellExecute = False
            prs.StartInfo.WorkingDirectory = "C:\GIStools\Proflura\bin"
            prs.Start()
            ' Blocks until the script exits, however long it takes; the exit code is not read, so
            ' KMLlesen then parses whatever temp.xml holds.
            prs.WaitForExit()
            prs.Close()

            ' The spelling ProFlura differs only in case from Proflura, which names the same file
            ' on the usual case-insensitive Windows file system.
            Dim Result = KMLlesen("C:\GIStools\ProFlura\temp.xml", FormatInfo)

            Return Result
        End If

    End Function

    ''' <summary>
    ''' Tests only for the first special character it finds, in the order ü Ü ä Ä ö Ö ß. Its
    ''' presence alone decides whether the source is copied under the fixed name Temp, which removes
    ''' the characters from the path wherever they occur. An exception is reported and leaves Pfad
    ''' as it was unless the final assignment was already reached.
    ''' </summary>
    Private Sub SonderZeichenImDateiname(ByRef Pfad As String)
        Try
            Dim NewPFad = Pfad
            Dim IstSonderzeichenDrin As Boolean
            If NewPFad.Contains("ü") Then
                IstSonderzeichenDrin = True
                NewPFad.Replace("ü", "u")
            ElseIf NewPFad.Contains("Ü") Then
                IstSonderzeichenDrin = True
                NewPFad.Replace("Ü", "u")
            ElseIf NewPFad.Contains("ä") Then
                IstSonderzeichenDrin = True
                NewPFad.Replace("ä", "a")
            ElseIf NewPFad.Contains("Ä") Then
                IstSonderzeichenDrin = True
                NewPFad.Replace("Ä", "a")
            ElseIf NewPFad.Contains("ö") Then
                IstSonderzeichenDrin = True
                NewPFad.Replace("ö", "o")
            ElseIf NewPFad.Contains("Ö") Then
                IstSonderzeichenDrin = True
                NewPFad.Replace("Ö", "o")
            ElseIf NewPFad.Contains("ß") Then
                IstSonderzeichenDrin = True
                NewPFad.Replace("ß", "s")
            End If
            If IstSonderzeichenDrin Then
                ' The folder is created on first use so the copy below has a target.
                If IO.Directory.Exists("C:\GIStools\Proflura\Import") = False Then IO.Directory.CreateDirectory("C:\GIStools\Proflura\Import")

                Dim FileName As String = System.IO.Path.GetFileNameWithoutExtension(Pfad)
                ' Every earlier file is deleted first; otherwise a leftover such as Temp.prj from
                ' a previous import would be found by the .prj check for the new one.
                Dim oldFile = System.IO.Directory.GetFiles("C:\GIStools\Proflura\Import")
                For Each oFi In oldFile
                    System.IO.File.Delete(oFi)
                Next
                ' Sibling files in the source folder are scanned, e.g. Feld.shp, Feld.dbf,
                ' Feld.shx and Feld.prj for source Feld.shp.
                Dim files = System.IO.Directory.GetFiles(System.IO.Path.GetDirectoryName(Pfad))
                For Each fi In files
                    ' The match compares the file's base name, so only files named like the source
                    ' (or FlaechenAbfrage files) are copied.
                    If String.Equals(System.IO.Path.GetFileNameWithoutExtension(fi), FileName, StringComparison.OrdinalIgnoreCase) Or System.IO.Path.GetFileNameWithoutExtension(fi).Contains("FlaechenAbfrage") Then
                        ' Every copy is named Temp plus the source extension. A file named like the
                        ' source replaces an earlier copy with the same extension; other files do not.
                        Dim NewCpyFile = "C:\GIStools\Proflura\Import\Temp" & System.IO.Path.GetExtension(fi)
                        If String.Equals(System.IO.Path.GetFileNameWithoutExtension(fi), FileName, StringComparison.OrdinalIgnoreCase) OrElse Not IO.File.Exists(NewCpyFile) Then IO.File.Copy(fi, NewCpyFile, True)
                    End If
                Next

                ' Example: D:\Äcker\Feld.shp becomes C:\GIStools\Proflura\Import\Temp.shp.
                Pfad = "C:\GIStools\Proflura\Import\Temp" & System.IO.Path.GetExtension(Pfad)
            End If
        Catch ex As Exception
            Datenmodel.Print.FehlerWindow(ex, "ImExport -> OGRReader-> Sonderzeichen", 202, False, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Liest KML- und umgewandelte *.shp-Dateien ein
    ''' </summary>
    ''' <param name="Pfad">Pfad der NeueFlächeDaten enthält (Dateiname mit *.kml)</param>
    ''' <param name="ImportInfo">Import Infos bezüglich des Laufes</param>
    ''' <returns>Dictionary(Of Feldname, Fläche)</returns>
    Private Function KMLlesen(ByVal Pfad As String, ByVal ImportInfo As ImportMaster) As Dictionary(Of String, String)
        ' Feldname and Feldname2 keep their values from one placemark to the next; they are only
        ' overwritten when a matching SimpleData is found.
        Dim Ergebniss As New Dictionary(Of String, String)
        Dim Feldname As String = "", Feldname2 As String = ""
        'XML lesen
        Try
            Using xmlR As XmlReader = XmlReader.Create(Pfad)

            ' Positions the reader at the schema; for KMZ imports the field names are taken from
            ' it below.
            xmlR.ReadToFollowing("Schema")

            Dim Schlüssel = ImportInfo.Schlüssel, Schlüssel2 = ImportInfo.Schlüssel2, IstDoppelID = ImportInfo.HatZweiAttributte
            Dim FieldCounter = 0

            ' For KMZ imports the key field is chosen from the schema instead of ImportInfo. The
            ' type test uses only the attributes read so far, so name="A" type="double" still
            ' stores A, while type="double" name="A" skips it.
            If TypeOf ImportInfo Is Import_GoogleKMZ Then
                Dim subr = xmlR.ReadSubtree
                Dim Liste As New Dictionary(Of Integer, String)

                Dim foundName = False
                Dim FeldGefunden = subr.ReadToFollowing("SimpleField")
                Do While FeldGefunden
                    Dim type As String = Nothing
                    If subr.HasAttributes Then
                        Do While (subr.MoveToNextAttribute())
                            If subr.Name = "type" Then type = subr.Value
                            If type <> "double" Then
                                If subr.Name = "name" Then
                                    Liste(FieldCounter) = subr.Value
                                End If
                            End If
                        Loop
                    End If
                    ' FieldCounter counts every SimpleField, including skipped ones, so each
                    ' stored key is the field's position in the schema.
                    FeldGefunden = subr.ReadToNextSibling("SimpleField")
                    FieldCounter += 1
                Loop

                ' The first stored field whose name contains "name" in any case wins, e.g. fields
                ' ID and Feldname select Feldname at position 1.
                For Each pair In Liste
                    If pair.Value.ToLower.Contains("name") Then
                        FieldCounter = pair.Key
                        Schlüssel = pair.Value
                        foundName = True
                        Exit For
                    End If
                Next

                ' Without a "name" field the first stored field is used; with no stored fields
                ' Schlüssel keeps the value from ImportInfo.
                If foundName = False AndAlso Liste.Count > 0 Then
                    FieldCounter = Liste.First.Key
                    Schlüssel = Liste.First.Value
                End If
            End If

            'Relevante Knoten (Parzellen/Felder)
            xmlR.ReadToFollowing("Placemark")
            ' findNode switches between two searches: SimpleData elements until the key value is
            ' read, then the next coordinates element, then back again.
            Dim findNode = "SimpleData"

            ' When ReadToFollowing finds nothing it leaves the reader at the end of the document,
            ' so the next Read returns False and the loop ends.
            Do While xmlR.Read()
                xmlR.ReadToFollowing(findNode)
                Select Case findNode
                    Case "SimpleData"
                        'KompKnoten
                        Select Case xmlR.NodeType
                            Case XmlNodeType.Element
                                If xmlR.HasAttributes Then
                                    ' Only the first attribute is compared, so the key name must
                                    ' be the first attribute of the SimpleData element.
                                    If xmlR.GetAttribute(0) = Schlüssel Then
                                        'Eintrag gefunden... 
                                        Feldname = xmlR.ReadElementString
                                        If IstDoppelID Then
                                            ' The second ID is read from the element right after
                                            ' the first only when the two columns are adjacent;
                                            ' otherwise the search continues until the element for
                                            ' Schlüssel2 is reached.
                                            If ImportInfo.ID2 = ImportInfo.Id + 1 Then
                                                Feldname2 = xmlR.ReadElementString
                                                findNode = "coordinates"
                                            End If
                                        Else
                                            findNode = "coordinates"
                                        End If
                                    ElseIf xmlR.GetAttribute(0) = Schlüssel2 Then
                                        'Eintrag gefunden... 
                                        If IstDoppelID Then Feldname2 = xmlR.ReadElementString
                                        ' Matching the second key also ends the search for this
                                        ' placemark, whether or not two IDs are configured.
                                        findNode = "coordinates"
                                    End If
                                End If
                            Case XmlNodeType.Text
                            Case XmlNodeType.EndElement
                        End Select
                    Case "coordinates"
                        'KompKnoten
                        Try
                            If ImportInfo.DateiTyp = ShapeTyps.Bayern Then
                                If Not String.IsNullOrWhiteSpace(Feldname2) Then
                                    ' For Bayern the two IDs are joined as text after trimming,
                                    ' e.g. "12 " and "3" give "12/3", with no number conversion.
                                    Ergebniss.Add(Feldname.Trim & "/" & Feldname2.Trim, xmlR.ReadElementString)
                                Else
                                    Ergebniss.Add(Feldname, xmlR.ReadElementString())
                                End If
                            ElseIf String.IsNullOrWhiteSpace(Feldname2) Then
                                ' Add throws on a duplicate key; the inner catch reports it, that
                                ' record is dropped and reading continues.
                                Ergebniss.Add(Feldname, xmlR.ReadElementString())
                            Else
                                ' Two numeric IDs form one key as Feldname/Feldname2, e.g. "12"
                                ' and "3" give "12/3".
                                Ergebniss.Add(CInt(Feldname.Replace(".", ",")) & "/" & CInt(Feldname2), xmlR.ReadElementString())
                            End If
                        Catch ex As Exception
                            ' Only this record is lost; findNode is still reset below, so the next
                            ' placemark is read normally.
                            Datenmodel.Print.FehlerWindow(ex, "ImExport -> OGRreader -> KMLlesen", 203, False, Nothing)
                        End Try
                        ' The search returns to SimpleData after every coordinates attempt,
                        ' whether it succeeded or failed.
                        findNode = "SimpleData"
                End Select
            Loop
            End Using
        Catch ex As Exception
            ' Any failure outside a single record, such as a missing or malformed file, returns
            ' Nothing rather than a partial dictionary, so callers must handle Nothing.
            Ergebniss = Nothing
            Datenmodel.Print.FehlerWindow(ex, "ImExport -> OGRreader -> KMLlesen", 203, False, Nothing)
        End Try
        Return Ergebniss
    End Function

    ''' <summary>
    ''' The archive is unpacked to the KML folder under the user's temp path, and its main document
    ''' must be doc.kml at the archive root. If that file is missing, KMLlesen returns Nothing. An
    ''' invalid archive throws from ExtractToDirectory, outside any catch here.
    ''' </summary>
    Private Function ReadKMZ(ByVal file As String, ImportInfo As ImportMaster) As Dictionary(Of String, String)
        Dim dir = Path.GetTempPath & "KML"
        Dim target = dir & "\doc.kml"
        ' ExtractToDirectory throws when an entry already exists, so the whole folder from an
        ' earlier archive is removed first.
        If IO.Directory.Exists(dir) Then IO.Directory.Delete(dir, True)
        IO.Compression.ZipFile.ExtractToDirectory(file, dir)
        Return KMLlesen(target, ImportInfo)
    End Function
End Class
End Namespace
