' Reads field data from regional agricultural application exports (shapefiles with DBF attributes,
' XML, CSV, GML, KMZ and ISO 11783 task data) and turns each record either into a geometry-only
' GeoData or into a fully populated Schlag. A public entry point picks a file with DateiOeffnen
' and classifies it with DateiErkennen, using DBF column-name signatures, the first XML element
' names via XMLFilePrüfen, or the extension alone. DateiVerarbeiten then chooses a format-specific
' ImportMaster, maps its columns and loads geometries keyed by identifier through OGRreader. It
' then walks the DBF records. The fields Datei, DateiTyp and ImportFormat carry state between
' these calls, so DateiTyp must be set before DateiVerarbeiten runs. Erstanlage decides the mode:
' for a farm without fields, records become Schlag objects saved in one batch; otherwise, or with
' ZusatzImport, GeoData are returned.
Imports Datenmodel
Imports Datenmodel.Stuff
Imports Datenmodel.GrundDaten.GeoDaten
Imports EGIS.ShapeFileLib
Imports System.Xml
Imports System.IO


Namespace Invekos
''' <summary>
''' Holds the mode switches set by the caller (Bundesland, ZusatzImport) and the per-file state
''' shared between detection and processing.
''' </summary>
Public Class InvekosReader
    Inherits ViewModelMaster
    Public Property ExtendData As IExtendedInvekosImort


    ''' <summary>
    ''' Compared against OGRreader.Länder values. It selects the extra file-dialog filter, settles
    ''' DBF signatures shared by several regions, and chooses how GeoData ids are formed during an
    ''' additional import. DateiErkennen may overwrite it with the current farm's state.
    ''' </summary>
    Public Property Bundesland As Integer
    ''' <summary>
    ''' When True, records always take the GeoData path, even for a farm without fields. Because the
    ''' Schlag path is never reached, the application-year dialog is also never shown.
    ''' </summary>
    Public Property ZusatzImport As Boolean

    ''' <summary>
    ''' Assigned in DateiVerarbeiten for every recognised type. It stays Nothing for types without
    ''' an importer, and in that case nothing is read.
    ''' </summary>
    Friend ImportFormat As ImportMaster = Nothing

    ''' <summary>
    ''' Runs the whole import for its side effects and discards the returned list. In first-creation
    ''' mode the records are saved as Schlag objects inside DateiVerarbeiten.
    ''' </summary>
    Public Sub Importieren()
        Datei = DateiOeffnen()
        If Datei Is Nothing Then Exit Sub
        ' Datei is passed ByRef, so for ".nn.shp" files the property afterwards points to the
        ' temporary copy that DateiVerarbeiten then reads.
        DateiTyp = DateiErkennen(Datei)
        If DateiTyp = ShapeTyps.Unbekannt Then Exit Sub

        DateiVerarbeiten(Datei)

    End Sub
    ''' <summary>
    ''' Written by DateiErkennen and read by the Select Case in DateiVerarbeiten and by the
    ''' zero-area check inside the record loop.
    ''' </summary>
    Private DateiTyp As ShapeTyps

    Public Property Datei As String
    ''' <summary>
    ''' Not read here. It is overwritten with the harvest year of every created Schlag, so after an
    ''' import it holds the last record's year.
    ''' </summary>
    Public Property Jahr As Integer

#Region "öffentliche Funktionen"

    ''' <summary>
    ''' Returns geometry sketches from a given path or, with no path, from a dialog choice. It
    ''' returns Nothing when the dialog is cancelled or the type is unknown.
    ''' </summary>
    Public Function SkizzenAuslesen(Optional DateiPFad As String = Nothing) As List(Of Datenmodel.GrundDaten.GeoDaten.GeoData)
        If DateiPFad Is Nothing Then
            Datei = DateiOeffnen()
        Else
            Datei = DateiPFad
        End If


        If Datei Is Nothing Then Return Nothing

        DateiTyp = DateiErkennen(Datei)
        ' ISO 11783 task data bypasses DateiVerarbeiten completely and is read by TaskDataAnalyse
        ' instead.
        If DateiTyp = ShapeTyps.ISO11783 Then
            Dim TD As New ISOXML.Lesen.TaskDataAnalyse
            Return TD.SkizzenEinlesen(Datei)
        End If
        If DateiTyp = ShapeTyps.Unbekannt Then Return Nothing


        Return DateiVerarbeiten(Datei)


    End Function

#End Region

    ''' <summary>
    ''' Returns the GeoData list on the geometry path. On the Schlag path it saves the queries and
    ''' returns an empty list. It returns Nothing when there is no importer, the dialog is
    ''' cancelled, the GIS tools are missing or no geometry was read.
    ''' </summary>
    Private Function DateiVerarbeiten(Datei As String) As List(Of Datenmodel.GrundDaten.GeoDaten.GeoData)
        ' Erstanlage counts every field of the current farm on each access, so it is evaluated
        ' once here and held fixed for the whole loop.
        Dim E = Erstanlage
        Dim ReturnData As New List(Of GeoData)
        Select Case DateiTyp
            Case ShapeTyps.BadenWürttemberg
                ImportFormat = New Import_BW
            Case ShapeTyps.Bayern
                ImportFormat = New Import_BY

            Case ShapeTyps.Brandenburg
                ImportFormat = New Import_BB
            Case ShapeTyps.Hessen
                ImportFormat = New Import_HE
            Case ShapeTyps.MecklenburgVorpommern
                ImportFormat = New Import_MV
            Case ShapeTyps.Niedersachsen
                ImportFormat = New Import_NDS


            Case ShapeTyps.NordrheinWestfalen
                ImportFormat = New Import_NRW
            Case ShapeTyps.RheinlandPfalz
                ImportFormat = New Import_RLP
            ' Uses the same importer as the older Rheinland-Pfalz layout; only the IstNeuesFormat
            ' flag set on the next line tells the two layouts apart.
            Case ShapeTyps.RheinlandPfalzLea
                ImportFormat = New Import_RLP
                ImportFormat.IstNeuesFormat = True
            Case ShapeTyps.Saarland
                ImportFormat = New Import_Saar
            Case ShapeTyps.Sachsen
                ImportFormat = New Import_Sachsen
            Case ShapeTyps.Sachsenanhalt
                ImportFormat = New Import_SaAnhalt
            Case ShapeTyps.SchleswigHolstein
                ImportFormat = New Import_SH
            Case ShapeTyps.GoogleKMZ
                ImportFormat = New Import_GoogleKMZ
            Case ShapeTyps.QGSI
                ImportFormat = New Import_QGSI
            Case ShapeTyps.Österreich
                ImportFormat = New Import_Austria
            Case ShapeTyps.JohnDeere
                ImportFormat = New Import_JohnDeere
            Case ShapeTyps.Helm
                ImportFormat = New Import_Helm
            Case ShapeTyps.Einfach
                ImportFormat = New Import_Einfach
            Case ShapeTyps.Thüringen
                ImportFormat = New Import_TH
                ' With this flag, names and numbers come from the record position, so the third
                ' record becomes "Schlag 3" with number 3.
                ImportFormat.AutoSchlagNummern = True
            Case Else
                ' Types without an importer, such as the Berufsgeossenschaft XML, end here. The
                ' method then skips all reading and returns Nothing.
                ImportFormat = Nothing
                MsgBox("In Vorbereitung")
        End Select
        ' Usually the chosen file, but replaced for GML input so that attributes and geometry are
        ' read from another path.
        Dim DateiName = Datei
        ' Collects the save queries of all fields so that they run together in one DModell.Query
        ' call after the loop.
        Dim Splicher As New List(Of Datenmodel.Datenbank.Query)
        If ImportFormat IsNot Nothing Then

            ' Declared outside the Try so that the Finally block can dispose it on every exit,
            ' including the early Returns.
            Dim Reader As DbfReader = Nothing
            Dim Antragsjahr As Integer
            Try
            If IO.Path.GetExtension(Datei).ToLower = ".gml" Then
                ' GML input has no DBF header to map, so fixed column indices and the key column
                ' name are set by hand.
                ImportFormat.Id = 0 : ImportFormat.Schlüssel = "SCHLAGNR" : ImportFormat.FLIK = 2
                ImportFormat.Nummer = 0 : ImportFormat.Jahr = 5


                ' From here on, DBF records and geometries are read from this fixed temporary
                ' shapefile instead of the chosen GML file.
                DateiName = "C:\GIStools\Proflura\temp.shp"

            ElseIf TypeOf ImportFormat Is Import_GoogleKMZ Then
                ' KMZ input only needs the key column name that OGR_Lesen uses for the dictionary
                ' keys; no DBF reader is opened.
                ImportFormat.Schlüssel = "number"

            Else

                Reader = New DbfReader(DateiName)
                ' Lets the importer set its column indices from the header names; a column index
                ' of -1 marks a column as absent in the checks below.
                ImportFormat.SpaltenZuordnen(Reader.GetFieldNames)
            End If

            ' The dialog appears only when there is no year column and fields are being created
            ' for the first time. In any other case Antragsjahr is not needed.
            If ImportFormat.Jahr = -1 And Erstanlage AndAlso ZusatzImport = False Then
                Dim JahrDialog As New fwpAntragsjahr
                ' Proposes the current year after March and the previous year before, so in month
                ' 2 the field shows the year minus one.
                If Now.Month > 3 Then
                    JahrDialog.txJahr.Text = Now.Year
                Else
                    JahrDialog.txJahr.Text = Now.Year - 1
                End If
                If JahrDialog.ShowDialog() Then
                    Antragsjahr = JahrDialog.txJahr.Text
                Else
                    ' Cancelling the dialog aborts the import before any geometry is read; the
                    ' Finally block still disposes the reader.
                    Return Nothing
                End If

            End If


            ' Maps an identifier string to a geometry string. Records only receive a geometry when
            ' their own identifier appears here as a key.
            Dim Geometrien As New Dictionary(Of String, String)
            Dim OGR As New OGRreader
            If OGR.OGR_Installiert Then
                Geometrien = OGR.OGR_Lesen(DateiName, ImportFormat)
            Else
                ' Without the OGR tools no geometry can be read, so the import stops here.
                MsgBox("GIS-Tools sind nicht installiert!", MsgBoxStyle.Information, "ProFlura")
                Return Nothing
            End If
            ' A fixed culture entry that serves as the fallback main, previous and pre-previous
            ' crop whenever no crop can be resolved.
            Dim ErzeugerArt = DModell.Grunddaten.Kulturen.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kultur, 219, Nothing))
            ' An empty dictionary skips all record processing and saving, and the method returns
            ' Nothing.
            If Geometrien.Count > 0 Then
                ' KMZ files carry no DBF, so each geometry directly becomes a GeoData named by its
                ' key, and nothing is saved.
                If TypeOf ImportFormat Is Import_GoogleKMZ Then
                    For Each kvp In Geometrien
                        Dim GeoD As New GeoData(DModell.Grunddaten.GeoDaten)
                        GeoD.Name = kvp.Key : GeoD.GData = kvp.Value
                        GeoD.CreateNewId()
                        ReturnData.Add(GeoD)
                    Next

                    Return ReturnData
                End If

                If Reader Is Nothing Then
                    ' Only GML input reaches this point without a reader, and it then opens the
                    ' temporary shapefile.
                    Reader = New DbfReader(DateiName)
                End If
                Dim Head = Reader.DbfRecordHeader
                ' Record indices are zero-based. An empty table runs no iteration and then
                ' executes an empty query batch.
                For Recordno = 0 To Head.RecordCount - 1
                    Dim Werte As String()

                    Debug.WriteLine(Recordno)
                    Werte = Reader.GetFields(Recordno)
                    For i As Integer = 0 To Werte.Length - 1
                        ' Applies to every column, not only to numbers. For example "1.25" becomes
                        ' "1,25", but dots inside names, ids and dates are replaced as well.
                        Werte(i) = Werte(i).Trim.Replace(".", ",")
                    Next

                    ' Geometry path: on later imports, or whenever ZusatzImport is set, records
                    ' become GeoData, and no Schlag is created or saved.
                    If E = False OrElse ZusatzImport Then
                        Dim GeoD As New GeoData(DModell.Grunddaten.GeoDaten)

                        ' The Name column comes first, then "Schlag " plus the number.
                        ' AutoSchlagNummern and the two-attribute form further down overwrite
                        ' both.
                        If ImportFormat.Name <> -1 Then
                            GeoD.Name = Werte(ImportFormat.Name)
                        ElseIf ImportFormat.Nummer <> -1 Then
                            GeoD.Name = "Schlag " & Werte(ImportFormat.Nummer)
                        End If
                        If ImportFormat.AutoSchlagNummern Then
                            GeoD.Name = "Schlag " & (Recordno + 1)
                        End If
                        If ImportFormat.Datum <> -1 Then
                            ' Takes only the text before the first space, so a trailing time part
                            ' is dropped; Datum is set only when IsDate accepts the rest.
                            Dim Z = Werte(ImportFormat.Datum).Split(" ")
                            If IsDate(Z(0)) Then
                                GeoD.Datum = CDate(Z(0))

                            End If
                        End If

                        If ImportFormat.HatZweiAttributte Then
                            GeoD.Name = "FSNr. " & Werte(ImportFormat.Nummer) & " Schlag " & Werte(ImportFormat.UnterNr)
                        End If
                        Dim gid As String
                        If ImportFormat.HatZweiAttributte Then
                            ' CInt normalises both parts, so "007" and "3" give the key "7/3". A
                            ' non-numeric value makes CInt throw.
                            gid = CInt(Werte(ImportFormat.Id).Trim) & "/" & CInt(Werte(ImportFormat.ID2).Trim)
                        Else
                            gid = Werte(ImportFormat.Id).Trim
                        End If

                        ' For Baden-Württemberg the Id column is tried as a Guid. If parsing
                        ' fails, tg stays Guid.Empty and the freshly created random id is kept.
                        If ZusatzImport AndAlso Bundesland = OGRreader.Länder.BW Then
                            GeoD.CreateNewId()

                            Dim tg As Guid
                            Guid.TryParse(Werte(ImportFormat.Id), tg)

                            If tg <> Guid.Empty Then GeoD.Id = tg

                        ElseIf ZusatzImport AndAlso Bundesland = OGRreader.Länder.NI Then
                            GeoD.CreateNewId()
                            ' For Niedersachsen the id is derived from the Id value, so importing
                            ' the same record again yields the same GeoData id.
                            GeoD.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Schlag, Werte(ImportFormat.Id), Nothing)
                        ElseIf ZusatzImport AndAlso Bundesland = OGRreader.Länder.JD Then
                            GeoD.CreateNewId()
                            ' This branch derives the id from the composed key gid instead of the
                            ' raw Id column.
                            GeoD.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Schlag, gid, Nothing)
                        End If

                        ' Records without a matching geometry are silently dropped from the
                        ' result.
                        If Geometrien.ContainsKey(gid) Then
                            GeoD.GData = Geometrien(gid)
                            ReturnData.Add(GeoD)

                        End If

                    Else
                        ' A value of 1 in the exclusion column skips the record entirely, so no
                        ' Schlag and no query are created for it.
                        If (ImportFormat.Ausschluss <> -1) AndAlso CDbl(Werte(ImportFormat.Ausschluss)) = 1 Then Continue For
                        Dim Schlag As New GrundDaten.Schlaege.Schlag(DModell.Grunddaten.Schlaege)


                        ' Each field gets the display options and the first entries of water flow
                        ' and slope as defaults; crop, soil and area are set further down.
                        Schlag.CreateNewId()
                        Schlag.AnzeigeOptionen = DModell.Grunddaten.SchlagAnzeigeOptionen

                        Schlag.Wasserfuehrung = DModell.Stammdaten.Wasserfuehrung.GetElement(0)

                        Schlag.Hangneigung = DModell.Stammdaten.Hangneigung.GetElement(0)
                        If ImportFormat.Name <> -1 Then

                            If ImportFormat.HatNameNummmerKombi Then
                                ' Re-encodes the name from ISO-8859-1 to UTF-8 and splits it on
                                ' "-". "12 - Nordfeld" gives number "12" and name "Nordfeld", and
                                ' "12" alone gives "Schlag 12".
                                Dim st = ChangeEncoding(Werte(ImportFormat.Name), System.Text.Encoding.GetEncoding("iso-8859-1"), System.Text.Encoding.UTF8).Split("-")
                                Schlag.SchlagNr = st(0).Trim
                                If st.Length > 1 Then
                                    Schlag.Name = st(1).Trim
                                Else
                                    Schlag.Name = "Schlag " & st(0)
                                End If

                            Else
                                Schlag.Name = ChangeEncoding(Werte(ImportFormat.Name), System.Text.Encoding.GetEncoding("iso-8859-1"), System.Text.Encoding.UTF8)
                            End If

                        ElseIf ImportFormat.Nummer <> -1 Then


                            Schlag.Name = "Schlag " & Werte(ImportFormat.Nummer)
                        End If

                        ' The main and sub number combine into a single number: Nummer 12 with
                        ' UnterNr 3 gives 123, and a non-numeric UnterNr gives 120.
                        If ImportFormat.HatZweiAttributte Then
                            If String.IsNullOrWhiteSpace(Schlag.Name) Then
                                Schlag.Name = "FSNr. " & Werte(ImportFormat.Nummer) & " Schlag " & Werte(ImportFormat.UnterNr)
                            End If
                            If IsNumeric(Werte(ImportFormat.UnterNr)) Then
                                Schlag.SchlagNr = Werte(ImportFormat.Nummer) * 10 + Werte(ImportFormat.UnterNr)

                            Else
                                Schlag.SchlagNr = Werte(ImportFormat.Nummer) * 10

                            End If

                        End If

                        ' Fixed defaults for soil index and soil type "sL", plus the rooting depth
                        ' from the current settings.
                        Schlag.Bodenwertzahl = 45

                        Schlag.Durchwurzelungstiefe = DModell.AktuelleSettings.Durchwurzelungstiefe
                        Schlag.Bodenart = DModell.Stammdaten.Bodenart.GetElement("sL")
                        If ImportFormat.Flaeche <> -1 Then
                            If IsNumeric(Werte(ImportFormat.Flaeche)) Then

                                ' The raw area is divided by the importer's factor; for example,
                                ' 12500 with a factor of 10000 gives 1.25. A non-numeric value
                                ' leaves the area unset.
                                Schlag.Flaeche = CDbl(Werte(ImportFormat.Flaeche)) / ImportFormat.FlächenFaktor
                                If Schlag.Flaeche = 0 Then
                                    ' The comparison groups left to right, so the condition is
                                    ' True for every type except RheinlandPfalz. Zero-area records
                                    ' are therefore skipped everywhere except in that format.
                                    If DateiTyp = ShapeTyps.RheinlandPfalz = False Then
                                        Continue For
                                    End If

                                End If
                            End If

                        End If

                        ' Excludes column 0 and Bayern files. Where it applies, this overwrites
                        ' any number already set by the name/number split or the two-attribute
                        ' form.
                        If ImportFormat.DateiTyp <> ShapeTyps.Bayern AndAlso ImportFormat.Nummer > 0 Then
                            Dim s As String = Werte(ImportFormat.Nummer)

                            If IsNumeric(s) Then
                                Schlag.SchlagNr = Werte(ImportFormat.Nummer)
                            Else
                                ' Keeps only the digits, for example "12a" becomes 12 and "A-3b7"
                                ' becomes 37. Text with no digit leaves the number unset.
                                Dim sr = ""
                                For t = 0 To s.Length - 1
                                    If IsNumeric(s.Substring(t, 1)) Then sr &= s.Substring(t, 1)
                                Next
                                If sr <> "" Then Schlag.SchlagNr = CInt(sr)
                            End If
                        End If


                        ' Assigning the current farm is what makes the field count in Erstanlage
                        ' on later imports.
                        Schlag.Betrieb = DModell.AktuellerBetrieb

                        If ImportFormat.NKulisse > -1 Then
                            ' Only the text "JA", in any letter case, marks the field as lying in
                            ' the area; any other value sets False.
                            Schlag.Nitratgebiet = Werte(ImportFormat.NKulisse).ToUpper = "JA"
                        End If
                        If ImportFormat.PKulisse > -1 Then
                            Schlag.Phosphatgebiet = Werte(ImportFormat.PKulisse).ToUpper = "JA"
                        End If

                        ' Austrian files resolve the crop through the separate mapping in
                        ' VmAMAimport. All other files look up the application code in the culture
                        ' list.
                        If ImportFormat.Kultur <> -1 OrElse ImportFormat.KulturKombi <> -1 Then
                            Dim KulturCode As Integer

                            Dim Kultur As Datenmodel.GrundDaten.Kulturen.Kultur
                            If ImportFormat.DateiTyp = ShapeTyps.Österreich Then
                                Kultur = ImpAustria.GetKultur(Werte(ImportFormat.Kultur))
                            Else
                                If ImportFormat.Kultur > 0 Then
                                    If IsNumeric(Werte(ImportFormat.Kultur)) Then KulturCode = Werte(ImportFormat.Kultur)
                                Else
                                    ' When the Kultur column index is not positive, the code is
                                    ' the part before the first dash of the combined column, so
                                    ' "411 - text" gives 411.
                                    KulturCode = Werte(ImportFormat.KulturKombi).Split("-")(0).Trim
                                End If


                                ' The importer may translate regional codes. A result of 0 means
                                ' no usable code, and the fallback culture is used.
                                KulturCode = ImportFormat.KulturUmschluesseln(KulturCode)
                                If KulturCode = 0 Then
                                    Kultur = ErzeugerArt
                                Else
                                    ' The first culture with a matching AntragsCode is taken. If
                                    ' none matches, Kultur stays Nothing and the unresolved-crop
                                    ' branch below applies.
                                    Kultur = DModell.Grunddaten.Kulturen.KulturListe.Values.Where(Function(K) K.AntragsCode = KulturCode).FirstOrDefault
                                End If
                            End If


                            If Kultur IsNot Nothing Then
                                ' Category "F" gets the grassland humus value from the settings;
                                ' every other category gets the arable value.
                                If Kultur.Kulturgruppe.KulturKategorie.Key = "F" Then
                                    Schlag.Humusgehalt = DModell.AktuelleSettings.HumusGruenland
                                Else
                                    Schlag.Humusgehalt = DModell.AktuelleSettings.HumusAckerland

                                End If
                                Schlag.Hauptkultur = Kultur
                                Schlag.StrohBergen = Kultur.HatErnterest
                                ' Permanent crops use themselves as previous and pre-previous
                                ' crop. Otherwise the previous crop comes from its own column or
                                ' the fallback, and the pre-previous crop is always the fallback.
                                If Kultur.Dauerkultur Then
                                    Schlag.Vorkultur = Kultur
                                    Schlag.VorVorkultur = Kultur
                                Else

                                    If ImportFormat.VorKultur <> -1 AndAlso IsNumeric(Werte(ImportFormat.VorKultur)) Then
                                        Dim VorKutur = DModell.Grunddaten.Kulturen.KulturListe.Values.Where(Function(K) K.AntragsCode = CDbl(Werte(ImportFormat.VorKultur))).FirstOrDefault
                                        If VorKutur IsNot Nothing Then
                                            Schlag.Vorkultur = VorKutur
                                        Else
                                            Schlag.Vorkultur = ErzeugerArt
                                        End If
                                    Else
                                        Schlag.Vorkultur = ErzeugerArt

                                    End If
                                    Schlag.VorVorkultur = ErzeugerArt
                                End If
                            Else
                                ' An unresolved crop gets the fallback culture for all three crop
                                ' slots, zero yield and a humus content of 3.
                                Schlag.Hauptkultur = ErzeugerArt
                                Schlag.Vorkultur = ErzeugerArt
                                Schlag.VorVorkultur = ErzeugerArt
                                Schlag.Ertrag = 0

                                Schlag.Humusgehalt = 3
                            End If
                        Else
                            Schlag.Hauptkultur = ErzeugerArt
                            Schlag.Vorkultur = ErzeugerArt
                            Schlag.VorVorkultur = ErzeugerArt
                            Schlag.Ertrag = 0

                            Schlag.Humusgehalt = 3
                        End If
                        ' Sets the sowing year only for a numeric value above zero; anything else
                        ' leaves it unset.
                        If ImportFormat.Ansaatjahr <> -1 Then If IsNumeric(Werte(ImportFormat.Ansaatjahr)) Then If CInt(Werte(ImportFormat.Ansaatjahr)) > 0 Then Schlag.Ansaatjahr = CInt(Werte(ImportFormat.Ansaatjahr))
                        If ImportFormat.Jahr = -1 Then
                            ' Without a year column, every record gets the year entered in the
                            ' dialog.
                            Schlag.Erntejahr = Antragsjahr
                        Else

                            If IsNumeric(Werte(ImportFormat.Jahr)) Then
                                Schlag.Erntejahr = Werte(ImportFormat.Jahr)
                            Else
                                If ImportFormat.DateiTyp = ShapeTyps.Österreich Then
                                    ' Non-numeric year values from Austrian files keep everything
                                    ' after their first three characters. Other formats leave the
                                    ' harvest year unset in that case.
                                    Schlag.Erntejahr = Werte(ImportFormat.Jahr).Substring(3)
                                End If
                            End If

                        End If
                        Jahr = Schlag.Erntejahr
                        If ImportFormat.WasserErosion <> -1 Then
                            ' Only these two exact codes map to entries 1 and 2. Any other value
                            ' leaves water erosion unset, while a missing column gives entry 0.
                            If Werte(ImportFormat.WasserErosion) = "K-Wasser-1" Then
                                Schlag.WasserErosion = DModell.Stammdaten.WasserErosion.GetElement(1)
                            ElseIf Werte(ImportFormat.WasserErosion) = "K-Wasser-2" Then
                                Schlag.WasserErosion = DModell.Stammdaten.WasserErosion.GetElement(2)

                            End If
                        Else
                            Schlag.WasserErosion = DModell.Stammdaten.WasserErosion.GetElement(0)
                        End If
                        Schlag.WindErosion = DModell.Stammdaten.WindErosion.GetElement(0)


                        Dim Sid As String
                        If ImportFormat.HatZweiAttributte Then
                            ' Unlike gid on the geometry path, both parts are only trimmed here,
                            ' so "007"/"3" stays "007/3" when looked up in the dictionary.
                            Sid = Werte(ImportFormat.Id).Trim & "/" & Werte(ImportFormat.ID2).Trim
                        Else
                            Sid = Werte(ImportFormat.Id).Trim
                        End If

                        If Geometrien.ContainsKey(Sid) Then

                            ' A matched geometry is wrapped in a new GeoData with its own id; a
                            ' field without a match is created without geometry.
                            Dim GD As New GeoData(DModell.Grunddaten.GeoDaten)
                            GD.GData = Geometrien(Sid)
                            GD.CreateNewId()

                            Schlag.GeoDaten = GD

                        End If
                        ' Column 0 is never used as the FLIK source, because the index must be
                        ' positive.
                        If ImportFormat.FLIK > 0 Then Schlag.FLIK = Werte(ImportFormat.FLIK)
                        ' Falls back to the Nummer column, including column 0, only when no number
                        ' was set above and the column is numeric.
                        If Schlag.SchlagNr = 0 AndAlso ImportFormat.Nummer >= 0 AndAlso IsNumeric(Werte(ImportFormat.Nummer)) Then Schlag.SchlagNr = Werte(ImportFormat.Nummer)
                        ' Position-based numbering wins over every name and number set earlier for
                        ' this record.
                        If ImportFormat.AutoSchlagNummern Then
                            Schlag.Name = "Schlag " & (Recordno + 1)
                            Schlag.SchlagNr = Recordno + 1
                        End If
                        ' The geometry's save queries are added before the field's own, so the
                        ' batch stores the GeoData ahead of the Schlag that refers to it.
                        If Schlag.GeoDaten IsNot Nothing Then Splicher.AddRange(Schlag.GeoDaten.Speichern(False, True, Nothing))

                        Splicher.AddRange(Schlag.Speichern(False, True, Nothing))

                    End If

                Next

                ' All collected queries run in one call, so nothing is stored until every record
                ' has been processed.
                DModell.Query(Splicher, False, False)
                Return ReturnData
            End If
            Finally
                ' Runs on every exit from the Try, including the Returns for a cancelled dialog,
                ' missing tools and the KMZ list.
                If Reader IsNot Nothing Then Reader.Dispose()
            End Try
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' Encodes the text with the source encoding and converts the bytes to the target. Characters
    ''' that the source encoding cannot represent are replaced during the first step.
    ''' </summary>
    Private Function ChangeEncoding(ByVal value As String, sourceEncoding As System.Text.Encoding, targetEncoding As System.Text.Encoding) As String
        Dim ansiValue As Byte() = sourceEncoding.GetBytes(value)
        Dim utf8Value As Byte() = System.Text.Encoding.Convert(sourceEncoding, targetEncoding, ansiValue)
        Return targetEncoding.GetString(utf8Value)
    End Function

#Region "PrivateMemberDeklarationen"


    ''' <summary>
    ''' True when no field in the list belongs to the current farm; the farm is compared by
    ''' reference. It is recounted on every access.
    ''' </summary>
    Public ReadOnly Property Erstanlage As Boolean
        Get
            Dim SchNr = (From S In DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Betrieb Is DModell.AktuellerBetrieb).Count

            Return (SchNr = 0)
        End Get
    End Property
    Private _ImpAustria As VmAMAimport
    ''' <summary>
    ''' Created on first use, so the Austrian mapping is only built when an Austrian file is
    ''' processed.
    ''' </summary>
    Private ReadOnly Property ImpAustria As VmAMAimport
        Get
            If _ImpAustria Is Nothing Then _ImpAustria = New VmAMAimport
            Return _ImpAustria
        End Get

    End Property

    ''' <summary>
    ''' Returns the chosen path, or Nothing on cancel. Both base filter strings contain five
    ''' entries, so FilterIndex 6 (one-based) selects the first region-specific entry appended
    ''' below.
    ''' </summary>
    Friend Function DateiOeffnen() As String
        Dim FD As New System.Windows.Forms.OpenFileDialog

        If Erstanlage Then
            FD.Filter = "Antragsdaten|*.shp;*.xml;*.csv|Shape-Datei|*.shp|XML-Datei|*.xml|CSV-Datei|*.csv|Alle Dateien |*.*"

        Else
            FD.Filter = "Geometrie-Datei|*.shp;TASKDATA.xml|Shape-Datei|*.shp|XML-Datei|*.xml|Google Earth Daten|*.kmz|Alle Dateien |*.*"
            FD.FilterIndex = 0

        End If


        Select Case Bundesland
            Case OGRreader.Länder.SH

                FD.Filter &= "|Anbau-Daten|*_parzellen.shp"
                FD.Filter &= "|Anbau-Daten|SH*AGR_NTNW_.nn.xml"
                FD.FilterIndex = 6

            Case OGRreader.Länder.HB, OGRreader.Länder.NI
                If Erstanlage Then
                    FD.Filter &= "|Anbau-Daten|*.xml"
                    FD.FilterIndex = 6

                Else
                    FD.Filter &= "|Geodaten|gfn_schlaege.shp"
                    FD.FilterIndex = 6
                End If
            Case OGRreader.Länder.BW
                If Erstanlage Then
                    ' Choosing Baden-Württemberg in first-creation mode switches on the use of
                    ' parcels in the settings before the dialog is even shown, so the setting
                    ' stays on if the user cancels.
                    DModell.AktuelleSettings.FlurStueckeVerwenden = True
                    FD.Filter &= "|FIONA-Daten|*.csv"
                    FD.FilterIndex = 6
                Else
                    FD.Filter &= "|Geodaten|fiona_*_WGS84.shp"
                    FD.FilterIndex = 6
                End If
            Case OGRreader.Länder.BY
                FD.Filter &= "|Anbau-Daten|Nutzung*.shp"
                FD.Filter &= "|Anbau-Daten|Feldstück*.shp"
                FD.FilterIndex = 6

            Case OGRreader.Länder.NRW
                FD.Filter &= "|Anbau-Daten|TS_*.shp|Anbau-Daten|Teilschlaggeometrien.gml"

                FD.FilterIndex = 6
            Case OGRreader.Länder.HE
                FD.Filter &= "|Anbaudaten |Schläg*.shp|Anbau-Daten|*schlag_pi*.shp"
                FD.FilterIndex = 6
            Case OGRreader.Länder.RLP
                FD.Filter &= "|Schlagdaten|SCHLAEGE_*.shp"
                FD.Filter &= "|Schlagdaten|SchlaegeExport.shp"
                FD.Filter &= "|Schlagdaten|Schlagdaten.shp"
                FD.FilterIndex = 6
            Case OGRreader.Länder.Sachsen
                FD.Filter &= "|Anbau-Daten|FAJ_*.shp"
                FD.Filter &= "|Anbau-Daten|Schläge_*.shp; Schlaege_*.shp"
                FD.FilterIndex = 6

            Case OGRreader.Länder.Saar
                FD.Filter &= "|Anbau-Daten|Schlag_pi*.shp"
                FD.FilterIndex = 6
            Case OGRreader.Länder.BrandB
                FD.Filter &= "|Anbau-Daten|12*_parzellen.shp"
                FD.FilterIndex = 6
            Case OGRreader.Länder.MVP
                FD.Filter &= "|Anbau-Daten|13*_parzellen.shp"
                FD.FilterIndex = 6
            Case OGRreader.Länder.SaAnhalt
                FD.Filter &= "|Anbau-Daten|15*.nn.shp"
                FD.FilterIndex = 6
            Case OGRreader.Länder.Thür
                FD.Filter &= "|Anbau-Daten|FNNH_*.shp"
                FD.FilterIndex = 6
            Case OGRreader.Länder.Helm
                FD.Filter &= "|Anbau-Daten|*.shp"
                FD.FilterIndex = 6
            ' This value has no named constant; it only adds a KMZ filter.
            Case -99
                FD.Filter &= "|KMZ-Daten|*.kmz"
                FD.FilterIndex = 6
            Case OGRreader.Länder.AT
                FD.Filter &= "|Anbau-Daten|*MFA*ERFFL_FLSL_*.shp"
                FD.Filter &= "|Anbau-Daten|FSTK_*.shp"
                FD.FilterIndex = 6
        End Select


        Dim Returwen = FD.ShowDialog

        If Returwen = Windows.Forms.DialogResult.OK Then Return FD.FileName Else Return Nothing
    End Function


    ''' <summary>
    ''' ByRef because ".nn.shp" files are redirected to a temporary copy; callers then continue with
    ''' that copy's path.
    ''' </summary>
    Friend Function DateiErkennen(ByRef Datei As String) As ShapeTyps
        Dim Ext = IO.Path.GetExtension(Datei).ToLower


        Select Case Ext
            Case ".shp"
                ' The ".nn" part is removed from the name: "15abc.nn.shp" gives fn "15abc.nn" and
                ' a copy named "15abc" in the temp folder.
                If Datei.Contains(".nn.shp") Then

                    Dim fn As String = IO.Path.GetFileNameWithoutExtension(Datei)
                    Dim sExportfile As String = fn.Substring(0, fn.Length - 3)
                    Dim DatPath = IO.Path.GetDirectoryName(Datei)
                    Dim Tmp As String = System.Environment.GetEnvironmentVariable("temp")
                    Dim tDatei = Tmp & "\" & sExportfile
                    IO.File.Copy(Datei, tDatei & ".shp", True)

                    Datei = tDatei & ".shp"

                    ' The DBF, SHX and optional PRJ companions are copied under the same base
                    ' name, so that the copied shapefile can be read as a complete set.
                    IO.File.Copy(DatPath & "\" & fn & ".dbf", tDatei & ".dbf", True)
                    IO.File.Copy(DatPath & "\" & fn & ".shx", tDatei & ".shx", True)
                    If IO.File.Exists(DatPath & "\" & fn & ".prj") Then IO.File.Copy(DatPath & "\" & fn & ".prj", tDatei & ".prj", True)
                End If

                ' Formats are told apart by column names at fixed positions. The first matching
                ' signature wins, so the order of the checks matters.
                Dim dbfReader = New DbfReader(Datei)
                Try
                Dim Header = dbfReader.DbfRecordHeader
                Dim Felder = dbfReader.GetFieldNames
                ' A DBF with a single column is treated as the simple format regardless of its
                ' column name.
                If Felder.Count = 1 Then Return ShapeTyps.Einfach
                If Felder(1) = "FID" AndAlso Felder(2) = "FSNr" AndAlso Felder(3) = "Name" AndAlso Felder(4) = "Jahr" AndAlso Felder(6) = "LFlaeche" Then Return ShapeTyps.Bayern
                If Felder(1) = "FID" AndAlso Felder(2) = "FSNr" AndAlso Felder(3) = "Schlag" AndAlso Felder(4) = "Flaeche" AndAlso Felder(5) = "Nutzung" Then Return ShapeTyps.Bayern

                If Felder(1) = "ud_id" AndAlso Felder(2) = "meldevertr" AndAlso Felder(4) = "objekttyp_" AndAlso Felder(6) = "bemerkung" Then Return ShapeTyps.BadenWürttemberg
                If Felder(0) = "geo_id" AndAlso Felder(1) = "ud_id" AndAlso Felder(4) = "meldev_id" AndAlso Felder(5) = "bez" AndAlso Felder(6) = "flaeche_ha" Then Return ShapeTyps.BadenWürttemberg
                If Felder(0) = "geo_id" AndAlso Felder(1) = "ud_id" AndAlso Felder(2) = "meldev_id" AndAlso Felder(3) = "bez" AndAlso Felder(4) = "flaeche_ha" Then Return ShapeTyps.BadenWürttemberg
                If Felder(0) = "vorl_typ" AndAlso Felder(1) = "bez" AndAlso Felder(2) = "flaeche_ha" AndAlso Felder(3) = "datum" AndAlso Felder(4) = "object_id" Then Return ShapeTyps.BadenWürttemberg
                If Felder(0) = "vorl_typ" AndAlso Felder(1) = "bez" AndAlso Felder(2) = "flaeche_ha" AndAlso Felder(6) = "datum" AndAlso Felder(3) = "object_id" Then Return ShapeTyps.BadenWürttemberg

                If Felder(0) = "OBJEKT_ID" AndAlso Felder(1) = "REG_NR" AndAlso Felder(2) = "FLIK" AndAlso Felder(3) = "JAHR" AndAlso Felder(4) = "SCHLAG_NR" Then Return ShapeTyps.Niedersachsen

                ' A table with 32 columns fails this check even when the names match, so it
                ' reaches the Brandenburg signature further down.
                If Felder(0) = "LFDNR" AndAlso Felder(1) = "BTNR" AndAlso Felder(2) = "ANTRAGSJAH" AndAlso Felder(3) = "ERZCODE" AndAlso Felder(4) = "PARZ_NR" AndAlso Not Felder.Length = 32 Then
                    If Bundesland = OGRreader.Länder.MVP Then Return ShapeTyps.MecklenburgVorpommern
                    Return ShapeTyps.Sachsenanhalt

                End If

                If Felder(0) = "id" AndAlso Felder(1) = "jahr" AndAlso Felder(2) = "btnr" AndAlso Felder(3) = "slnr" AndAlso Felder(4) = "suna" Then Return ShapeTyps.RheinlandPfalz


                If Felder(0) = "SCHLAGNR" AndAlso Felder(1) = "KTA_VJ" AndAlso Felder(2) = "KTA_AJ" AndAlso Felder(3) = "SCHLAGFLAE" AndAlso Felder(4) = "LE_FLAECHE" Then Return ShapeTyps.RheinlandPfalzLea
                If Felder(0) = "SCHLAGSATZ" AndAlso Felder(1) = "SCHLAGNR" AndAlso Felder(2) = "KTA_VJ" AndAlso Felder(3) = "KTA_AJ" AndAlso Felder(4) = "SCHLAGFLAE" AndAlso Felder(5) = "LE_FLAECHE" Then Return ShapeTyps.RheinlandPfalzLea


                If Felder(0) = "JAHR" AndAlso Felder(1) = "BNR15" AndAlso Felder(2) = "SLNR" AndAlso Felder(3) = "KULTURART" AndAlso Felder(4) = "FLAECHE" Then Return ShapeTyps.RheinlandPfalz

                If Felder(0) = "schlagnr_a" AndAlso Felder(1) = "lage_bez" AndAlso Felder(2) = "beantr_gro" AndAlso Felder(3) = "ncode_aktu" AndAlso Felder(4) = "nzng_aktue" AndAlso Felder(5) = "ncode_vorj" Then Return ShapeTyps.Hessen
                If Felder(0) = "haupt_sn" AndAlso Felder(1) = "schlagnr" AndAlso Felder(2) = "lage_bez" AndAlso Felder(3) = "flik_akt" AndAlso Felder(4) = "ncode_ak" AndAlso Felder(5) = "nzng_aktue" Then Return ShapeTyps.Hessen
                If Felder(0) = "schlagnr" AndAlso Felder(1) = "lage_bez" AndAlso Felder(4) = "ncode_ak" AndAlso Felder(5) = "nzng_akt" AndAlso Felder(6) = "ncode_vo" Then Return ShapeTyps.Hessen
                If Felder(0) = "haupt_sn" AndAlso Felder(1) = "schlagnr" AndAlso Felder(2) = "lage_bez" AndAlso Felder(4) = "ncode_ak" AndAlso Felder(5) = "nzng_akt" AndAlso Felder(6) = "ncode_vo" Then Return ShapeTyps.Hessen
                If Felder(0) = "FID" AndAlso Felder(1) = "ID" AndAlso Felder(2) = "EREGION" AndAlso Felder(4) = "V_NCODE" AndAlso Felder(3) = "SCHLAGNR" Then Return ShapeTyps.Hessen
                If Felder(0) = "geowd_id" AndAlso Felder(1) = "geowd_geo_" AndAlso Felder(2) = "geowd_fpg" AndAlso Felder(3) = "geowd_geo_" Then Return ShapeTyps.Hessen
                If Felder(0) = "schlagnr_a" AndAlso Felder(1) = "lage_bez" AndAlso Felder(2) = "beantr_gro" AndAlso Felder(3) = "netto_groe" AndAlso Felder(4) = "ncode_aktu" AndAlso Felder(5) = "nzng_aktue" Then Return ShapeTyps.Hessen

                If Felder(1) = "AS_ID" AndAlso Felder(2) = "JAHR" AndAlso Felder(3) = "V_SCHLAGNR" AndAlso Felder(4) = "SCHLAGNR" Then Return ShapeTyps.Saarland

                ' This signature checks only four columns, so it also catches the 32-column
                ' variant excluded above.
                If Felder(0) = "LFDNR" AndAlso Felder(1) = "BTNR" AndAlso Felder(2) = "ANTRAGSJAH" AndAlso Felder(3) = "ERZCODE" Then Return ShapeTyps.Brandenburg

                If Felder(0) = "SCHLAGNR" AndAlso Felder(1) = "TEILSCHLAG" AndAlso Felder(2) = "SCHLAGBEZ" AndAlso Felder(3) = "FLIK" AndAlso Felder(4) = "LFDNRFLIK" AndAlso Felder(5) = "ADRESSNR" AndAlso Felder(6) = "WJAHR" Then Return ShapeTyps.NordrheinWestfalen

                If Felder(0) = "BNR" AndAlso Felder(1) = "ERZCODE" AndAlso Felder(2) = "EXCHANGE_I" AndAlso Felder(6) = "ID" AndAlso Felder(7) = "JAHR" Then Return ShapeTyps.Sachsen
                If Felder(0) = "BNR" AndAlso Felder(1) = "ERZCODE" AndAlso Felder(2) = "EXCHANGE_I" AndAlso Felder(4) = "ID" AndAlso Felder(5) = "JAHR" Then Return ShapeTyps.Sachsen
                If Felder(0) = "BNR" AndAlso Felder(1) = "ERZCODE" AndAlso Felder(2) = "EXCHANGE_I" AndAlso Felder(3) = "FB_BEZEICH" AndAlso Felder(4) = "JAHR" Then Return ShapeTyps.Sachsen
                If Felder(0) = "BNR" AndAlso Felder(1) = "ERZCODE" AndAlso Felder(2) = "EXCHANGE_I" AndAlso Felder(3) = "FB_BEZEICH" AndAlso Felder(5) = "JAHR" Then Return ShapeTyps.Sachsen


                ' This header is shared by several regions. Bundesland decides between them, and
                ' any state other than the three listed gives Mecklenburg-Vorpommern.
                If Felder(0) = "NUMMER" AndAlso Felder(1) = "NAME" AndAlso Felder(2) = "FLAECHE" AndAlso Felder(3) = "AKTFLAECHE" Then
                    ' When Bundesland still equals ShapeTyps.Unbekannt, it is overwritten with the
                    ' current farm's state, and that value persists for later calls.
                    If Bundesland = ShapeTyps.Unbekannt Then Bundesland = DModell.AktuellerBetrieb.BLand
                    If Bundesland = OGRreader.Länder.SH Then Return ShapeTyps.SchleswigHolstein
                    If Bundesland = OGRreader.Länder.BrandB Then Return ShapeTyps.Brandenburg
                    If Bundesland = OGRreader.Länder.SaAnhalt Then Return ShapeTyps.Sachsenanhalt
                    Return ShapeTyps.MecklenburgVorpommern
                End If
                If Felder(0) = "HBNR" AndAlso Felder(1) = "TBNR" AndAlso Felder(2) = "BBK" AndAlso Felder(3) = "FART" Then Return ShapeTyps.Österreich
                If Felder(0) = "ID" AndAlso Felder(1) = "NUMMER" AndAlso Felder(2) = "TEILNUM" AndAlso Felder(3) = "NAME" Then Return ShapeTyps.JohnDeere
                If Felder(0) = "CLIENT_NAM" AndAlso Felder(1) = "FARM_NAME" AndAlso Felder(3) = "POLYGONTYP" AndAlso Felder(4) = "CLIENT_ID" AndAlso Felder(5) = "FARM_ID" Then Return ShapeTyps.JohnDeere


                If Felder(0) = "SchlagNrIn" AndAlso Felder(1) = "EJahr" AndAlso Felder(2) = "SchlagBez" AndAlso Felder(3) = "SchlagNr" Then Return ShapeTyps.Helm
                If Felder(0) = "SCHLAGNR" AndAlso Felder(1) = "TEILSCHLAG" AndAlso Felder(2) = "SCHLAGBEZ" AndAlso Felder(3) = "ADRESSNR" AndAlso Felder(4) = "WJAHR" AndAlso Felder(5) = "FLNETTO" Then Return ShapeTyps.NordrheinWestfalen

                ' The column count is checked first, so a two-column table is not indexed at
                ' Felder(2) or Felder(3).
                If Felder.Length = 2 AndAlso Felder(0) = "id" AndAlso Felder(1) = "Name" Then Return ShapeTyps.QGSI

                If Felder(0) = "id" AndAlso Felder(1) = "ar" AndAlso Felder(2) = "Kultur" AndAlso Felder(3) = "SchlagName" Then Return ShapeTyps.QGSI
                If Felder(0) = "id" AndAlso Felder(1) = "number" AndAlso Felder(2) = "name" AndAlso Felder(3) = "farmedarea" Then Return ShapeTyps.QGSI

                If Felder(0) = "GEOWD_LCHA" AndAlso Felder(1) = "GEOWD_FREE" AndAlso Felder(2) = "GEOWD_ID" Then Return ShapeTyps.Thüringen


                ' For an unrecognised table, the column names are shown in a message and copied to
                ' the clipboard, one per line.
                Dim FieldNames = dbfReader.GetFieldNames
                Dim ColNames = ""
                For i As Integer = 0 To FieldNames.Length - 1
                    ColNames &= FieldNames(i) & vbCrLf
                Next

                MsgBox("Unbekanntes Shape-File mit " & Header.FieldCount & " Spalten!" & vbCrLf & vbCrLf & ColNames, MsgBoxStyle.Information, "ProFlura-Shapereader")
                System.Windows.Forms.Clipboard.Clear()
                Windows.Forms.Clipboard.SetText(ColNames)
                Return ShapeTyps.Unbekannt
                Finally
                    ' Runs on every Return in this block, including the early signature matches.
                    dbfReader.Dispose()
                End Try
            Case ".xml"
                ' An unmatched result, including the empty string, leaves this Select without a
                ' return value and falls through to Unbekannt at the end.
                Select Case XMLFilePrüfen(Datei)
                    Case "NI" : Return ShapeTyps.Niedersachsen
                    Case "HB" : Return ShapeTyps.Niedersachsen
                    Case "SH" : Return ShapeTyps.SchleswigHolstein
                    Case "HH" : Return ShapeTyps.SchleswigHolstein
                    Case "NW" : Return ShapeTyps.NordrheinWestfalen
                    ' This type has no importer in DateiVerarbeiten and therefore ends there in
                    ' the Case Else message.
                    Case "BGP" : Return ShapeTyps.Berufsgeossenschaft
                    Case "AT" : Return ShapeTyps.Österreich
                    Case "ISOXML" : Return ShapeTyps.ISO11783

                End Select

            ' CSV, GML and KMZ files are classified by extension alone, without reading their
            ' content.
            Case ".csv"
                Return ShapeTyps.BadenWürttemberg
            Case ".gml"
                Return ShapeTyps.NordrheinWestfalen
            Case ".kmz"
                Return ShapeTyps.GoogleKMZ
        End Select
        Return ShapeTyps.Unbekannt
    End Function
    ''' <summary>
    ''' Returns a short region code, "ISOXML" for task data, or an empty string when the element
    ''' sequence is unknown or the file has fewer than five elements.
    ''' </summary>
    Public Function XMLFilePrüfen(ByVal Pfad As String) As String
        ' Task data is recognised by its file name alone, so the file is not opened at all.
        If Pfad.ToUpper.EndsWith("TASKDATA.XML") Then Return "ISOXML"
        Dim DName As String
        DName = ""

        Dim I As Integer
        Using reader As XmlReader = XmlReader.Create(Pfad)
        Dim SubCheck As String = ""

        While reader.Read()

            Select Case reader.NodeType
                Case XmlNodeType.Element
                    ' Every element name is appended with a trailing space, so the signatures
                    ' below must end with a space.
                    SubCheck &= reader.Name & " "
                    I += 1
                Case XmlNodeType.EndElement

                Case XmlNodeType.Text

                Case XmlNodeType.XmlDeclaration

                Case XmlNodeType.Whitespace

                Case XmlNodeType.SignificantWhitespace

                Case XmlNodeType.EndEntity
            End Select

            ' Only the names of the first five start elements are compared, and reading stops
            ' right after the fifth. Whitespace, text and end tags are not counted.
            If I = 5 Then
                Select Case SubCheck
                    Case "export antragsteller absender anschrift adresse " : DName = "NI"
                    Case "nn antragsjahr anzahl bnrzd gesamtnetto " : DName = "SH"
                    Case "nn antragsjahr anzahl bnrzd firma " : DName = "SH"
                    Case "nn antragsjahr anzahl bnrzd land " : DName = "SH"
                    Case "nn antragsjahr anzahl bnrzd unr " : DName = "NW"
                    Case "einsatzplan info polygon polygon polygon " : DName = "BGP"
                    Case "flaechenexport absender betrieb schlaege schlag " : DName = "NI"
                    Case "ns2:hauptantrag absender akteurAendern bankverbindung betriebsleiter " : DName = "NI"
                    Case "ns2:hauptantrag absender akteurAendern bankverbindung beteiligter " : DName = "NI"
                    Case "feldstuecksliste hauptbetriebsnummer bbknummer foerderart feldstuecke " : DName = "AT"
                    Case "import antragsdaten absender registriernummer akteur " : DName = "NI"
                    Case "import antragsdaten absender registriernummer akteurSla " : DName = "NI"
                    Case Else
                        ' An unknown sequence is shown to the user together with the collected
                        ' names, and DName stays empty.
                        MsgBox("Unbekanntes xml-Format!" & vbCrLf & vbCrLf & SubCheck & vbCrLf & vbCrLf & "Bitte überprüfen Sie, ob Sie die korrekte Datei gewählt haben." & vbCrLf & "Evtl. besteht auch die Möglichkeit, dass sich das Datenformat geändert hat. Bitte kontaktieren Sie den Support der FENNETO GmbH!")


                End Select

                Exit While
            End If


        End While
        End Using

        Return DName

    End Function
#End Region

End Class

End Namespace
