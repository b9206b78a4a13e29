' Reads an agricultural application XML file and turns it into unsaved field records (Schlag
' objects wrapped in SchlagImport) plus contact and office data on the current Betrieb. OnImport
' makes a single forward pass with XmlReader and acts only on start elements and their attributes.
' Attributes of flik_deni and teilschlag elements are applied to the most recent schlag element.
' After the pass it fills default soil and crop values on every collected Schlag, saves the
' Betrieb and raises Daten1Geladen. The Schlag objects are saved only later, by
' SkizzenZuordnungSpeichern, which first attaches geometries from GeoDaten matched through the
' RefID each teilschlag supplied. SHPname locates the shapefile holding those geometries next to
' Datei.
#Region "Imports"

Imports System.Xml
Imports System.IO
Imports System.Text
Imports Datenmodel
Imports Datenmodel.Kalender
Imports Datenmodel.Stammdaten
Imports EGIS.ShapeFileLib
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Kulturen
Imports Datenmodel.Stuff
Imports System.Runtime.Remoting.Metadata.W3cXsd2001
Imports FluentFTP
Imports Datenmodel.Labels
Imports Datenmodel.Feldstuecke
Imports Datenmodel.Betriebsorganisation
Imports Datenmodel.Technik
Imports psw
Imports System.Security.Cryptography
Imports Datenmodel.KontaktDaten
Imports Datenmodel.Referenzbetriebe
Imports Newtonsoft.Json
Imports Microsoft.Win32
Imports Renci.SshNet
Imports ImExport.WasserSpeichern
Imports FENNETO.DworkPipes
Imports System.Windows.Documents
Imports System.Windows.Controls
Imports System.Web
Imports eGIS.Webservices.ArcGIS
Imports eGIS.Webservices
Imports Datenmodel.Importprofile
Imports eGIS.Webservices.ArcGIS.ArcGISServices
Imports FENNETOControls.Kalender
Imports Datenmodel.Pflanzenschutz
Imports Datenmodel.Lagerverwaltung
Imports psw.Channels
Imports eGIS.Webservices.ArcGIS.ImageServices
Imports Datenmodel.Jahresabschluss

#End Region

Namespace Invekos

    ''' <summary>
    ''' Import for one file format behind IExtendedInvekosImort. Datei must be set before OnImport
    ''' or SHPname is called, and GeoDaten must be filled before SkizzenZuordnungSpeichern.
    ''' </summary>
    Public Class NiedersachsenXML
        Inherits ViewModelMaster
        Implements IExtendedInvekosImort
        ''' <summary>
        ''' Geometries that SkizzenZuordnungSpeichern searches by Id; it has to be assigned before
        ''' that call.
        ''' </summary>
        Public Property GeoDaten As List(Of Datenmodel.GrundDaten.GeoDaten.GeoData) Implements IExtendedInvekosImort.GeoDaten

        ''' <summary>
        ''' Path of the XML file. OnImport opens it, and SHPname looks for the shapefile in the same
        ''' directory.
        ''' </summary>
        Public Property Datei As String Implements IExtendedInvekosImort.Datei

        ''' <summary>
        ''' Raised once at the end of OnImport, after the Betrieb has been saved.
        ''' </summary>
        Public Event Daten1Geladen() Implements IExtendedInvekosImort.Daten1Geladen

        ''' <summary>
        ''' Links each imported Schlag to its geometry and then stores both. It relies on
        ''' SchlagListe from OnImport and on GeoDaten from the caller.
        ''' </summary>
        Public Sub SkizzenZuordnungSpeichern() Implements IExtendedInvekosImort.SkizzenZuordnungSpeichern


            For Each SI As SchlagImport In SchlagListe
                ' The wanted Id is built from the RefID of the last teilschlag. When nothing
                ' matches, GeoDaten stays Nothing, the two ?. calls below are skipped, and the
                ' Schlag is saved without a geometry.
                SI.Schlag.GeoDaten = GeoDaten.FirstOrDefault(Function(G) G.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.GeodatenMitID, SI.RefID, Nothing))
                ' Runs only after the lookup by Id above has finished, and before the geometry is
                ' stored.
                SI.Schlag.GeoDaten?.CreateNewId()
                SI.Schlag.GeoDaten?.Speichern(True, True, Nothing)
                ' OnImport never saves a Schlag, so this is the only place where imported fields
                ' are persisted.
                SI.Schlag.Speichern(True, True, Nothing)
            Next
        End Sub

        ''' <summary>
        ''' Starts empty. OnImport only appends to it, so a second call adds the new fields after
        ''' the ones already in the list.
        ''' </summary>
        Public Property SchlagListe As List(Of SchlagImport) = New List(Of SchlagImport) Implements IExtendedInvekosImort.SchlagListe

        ''' <summary>
        ''' Comes from antragsjahr on a hauptantrag element, else from flaechenexport, else from the
        ''' dialog at the end of OnImport.
        ''' </summary>
        Public Property Jahr As Integer Implements IExtendedInvekosImort.Jahr

        ''' <summary>
        ''' Always False, so this import never reports a cancellation.
        ''' </summary>
        Public ReadOnly Property Abgebrochen As Boolean Implements IExtendedInvekosImort.Abgebrochen
            Get
                Return False
            End Get
        End Property

        Public Property UnternehmensNummer As String Implements IExtendedInvekosImort.UnternehmensNummer

        Public Property Ueberspringen As Boolean Implements IExtendedInvekosImort.Ueberspringen
        ''' <summary>
        ''' Set to True at the start of OnImport and not changed inside it. During a run, a
        ''' previous-year culture therefore always goes to Vorkultur, and schlag_groesse is always
        ''' applied.
        ''' </summary>
        Public bAktuellesJahr As Boolean

        Public Sub OnImport() Implements IExtendedInvekosImort.OnImport
            ' The address, office, year and registration attributes below write straight into this
            ' object, which is saved once at the end.
            Dim Betrieb As Datenmodel.GrundDaten.Betriebe.Betrieb = DModell.AktuellerBetrieb
            Using xmlReader As XmlReader = XmlReader.Create(Datei)
                bAktuellesJahr = True

                ' Name of the previous start element. adresse is read only when it comes directly
                ' after anschrift.
                Dim LetzerElementName As String = ""
                ' Schlag and SI hold the latest schlag element. flik_deni and teilschlag change
                ' them, so they must follow their schlag in the document.
                Dim Schlag As Datenmodel.GrundDaten.Schlaege.Schlag = Nothing
                Dim SI As SchlagImport = Nothing
                ' Set per schlag; it decides whether teilschlag sizes are added together.
                Dim TeilGroessen As Boolean = False

                ' Only Element nodes are handled. The other node types listed at the end of the
                ' Select do nothing.
                Do While xmlReader.Read()
                    Select Case xmlReader.NodeType
                        Case XmlNodeType.Element
                            If xmlReader.Name = "schlag" Then
                                If xmlReader.HasAttributes Then
                                    ' HasAttributes guarantees that this move succeeds. The
                                    ' Do…Loop While MoveToNextAttribute then visits each attribute
                                    ' exactly once.
                                    xmlReader.MoveToFirstAttribute()
                                    ' Created in DModell.Grunddaten.Schlaege but not stored until
                                    ' SkizzenZuordnungSpeichern runs.
                                    Schlag = New Datenmodel.GrundDaten.Schlaege.Schlag(DModell.Grunddaten.Schlaege)

                                    SI = New SchlagImport
                                    SI.Schlag = Schlag

                                    Do
                                        Select Case xmlReader.Name
                                            ' Two attribute spellings are accepted for the same
                                            ' value; when both are present, the later one wins.
                                            Case "schlag_nr", "nr"
                                                Schlag.SchlagNr = xmlReader.Value
                                            Case "schlag_bezeichnung", "bezeichnung"
                                                Schlag.Name = xmlReader.Value

                                            Case "kultur_code_vorjahr"
                                                ' Looks up the Kultur by AntragsCode and takes the
                                                ' first match. An unknown code leaves the Schlag
                                                ' unchanged.
                                                Dim K As Kultur = DModell.Grunddaten.Kulturen.KulturListe.Values.FirstOrDefault(Function(LK As Kultur) LK.AntragsCode = xmlReader.Value)
                                                If K IsNot Nothing Then
                                                    If bAktuellesJahr Then
                                                        Schlag.Vorkultur = K
                                                    Else
                                                        Schlag.Hauptkultur = K
                                                    End If

                                                End If


                                            ' If both codes are present and both match, the later
                                            ' attribute overwrites Hauptkultur.
                                            Case "kultur_code", "kultur_fach_code"
                                                Dim K As Kultur = DModell.Grunddaten.Kulturen.KulturListe.Values.FirstOrDefault(Function(LK As Kultur) LK.AntragsCode = xmlReader.Value)

                                                If K IsNot Nothing Then
                                                    Schlag.Hauptkultur = K
                                                End If
                                            ' Fills the area only while it is still 0, so it acts
                                            ' as a fallback. Example: with
                                            ' schlag_groesse_vorjahr="3,0" before
                                            ' schlag_groesse="2,5", the area is first 3.0 and then
                                            ' overwritten to 2.5.
                                            Case "schlag_groesse_vorjahr"

                                                If Schlag.Flaeche = 0 Then
                                                    ' Commas become dots and the value is parsed with
                                                    ' the invariant culture: "1.25" and "1,25" both
                                                    ' give 1.25.
                                                    Schlag.Flaeche = Double.Parse(xmlReader.Value.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
                                                End If


                                            ' Overwrites any earlier area as long as the parsed
                                            ' value is above zero.
                                            Case "schlag_groesse", "geometrie_groesse"
                                                If bAktuellesJahr Then
                                                    If Double.Parse(xmlReader.Value) > 0 Then
                                                        Schlag.Flaeche = Double.Parse(xmlReader.Value.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
                                                    End If

                                                End If
                                            ' Another fallback, used only when no earlier
                                            ' attribute produced a non-zero area.
                                            Case "beantragte_flaeche"

                                                If Schlag.Flaeche = 0 Then
                                                    Schlag.Flaeche = Double.Parse(xmlReader.Value.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
                                                End If

                                            ' A later flik_deni element replaces this value.
                                            Case "flik"
                                                Schlag.FLIK = xmlReader.Value

                                        End Select

                                    Loop While xmlReader.MoveToNextAttribute()
                                    ' Partial-field sizes only count for a field that set no size
                                    ' of its own.
                                    TeilGroessen = (Schlag.Flaeche = 0)
                                    ' Added even without a size or a culture; OnImport later fills
                                    ' in MussSchlag and the defaults.
                                    SchlagListe.Add(SI)

                                End If
                            ElseIf xmlReader.Name = "flik_deni" Then
                                If xmlReader.HasAttributes Then
                                    xmlReader.MoveToFirstAttribute()
                                    ' Joins the listed attribute values in the order they appear
                                    ' in the document, with no separator between them. Any other
                                    ' attribute is ignored.
                                    Dim Schluessel As New StringBuilder()
                                    Do
                                        Select Case xmlReader.Name
                                            Case "nation"
                                                Schluessel.Append(xmlReader.Value)
                                            Case "land"
                                                Schluessel.Append(xmlReader.Value)
                                            Case "li_hb"
                                                Schluessel.Append(xmlReader.Value)
                                            Case "jahr"
                                                Schluessel.Append(xmlReader.Value)
                                            Case "gemarkung"
                                                Schluessel.Append(xmlReader.Value)
                                            Case "lfdnr"
                                                Schluessel.Append(xmlReader.Value)

                                        End Select

                                    Loop While xmlReader.MoveToNextAttribute()
                                    ' Replaces the flik attribute of the enclosing schlag.
                                    Schlag.FLIK = Schluessel.ToString()

                                End If
                            ElseIf xmlReader.Name = "teilschlag" Then
                                If xmlReader.HasAttributes Then
                                    xmlReader.MoveToFirstAttribute()

                                    ' Partial-field sizes add up when the schlag set no size
                                    ' itself. A schlag_groesse of 2,0 stays 2,0 whatever its
                                    ' partial fields carry; without it, teilschlag sizes of 1,5 and
                                    ' 2,0 give 3,5.
                                    Do
                                        Select Case xmlReader.Name
                                            ' If the area is 0, the first partial size sets it.
                                            ' After that, further sizes are added only when
                                            ' TeilGroessen was True for this schlag.
                                            Case "geometrie_groesse"
                                                If Schlag.Flaeche = 0 Then
                                                    Schlag.Flaeche = Double.Parse(xmlReader.Value.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
                                                ElseIf TeilGroessen Then
                                                    Schlag.Flaeche += Double.Parse(xmlReader.Value.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
                                                End If
                                            ' Each teilschlag overwrites RefID, so the last one in
                                            ' a schlag decides which geometry
                                            ' SkizzenZuordnungSpeichern attaches.
                                            Case "arkos_objekt_id", "gela_objekt_id"
                                                SI.RefID = xmlReader.Value
                                        End Select

                                    Loop While xmlReader.MoveToNextAttribute()
                                End If
                            ElseIf xmlReader.Name = "adresse" Then
                                ' Depends on LetzerElementName, so adresse is read only directly
                                ' after an anschrift element.
                                If LetzerElementName = "anschrift" Then

                                    If xmlReader.HasAttributes Then
                                        xmlReader.MoveToFirstAttribute()
                                        Do
                                            Select Case xmlReader.Name
                                                Case "nachname"
                                                    ' Overwrites the Betrieb contact fields with values
                                                    ' from the document.
                                                    Betrieb.Kontakt.Name = xmlReader.Value
                                                Case "vorname"
                                                    Betrieb.Kontakt.Vorname = xmlReader.Value
                                                Case "strasse"
                                                    Betrieb.Kontakt.Strasse = xmlReader.Value
                                                Case "ort"
                                                    Betrieb.Kontakt.Ort = xmlReader.Value
                                                Case "plz"
                                                    Betrieb.Kontakt.PLZ = xmlReader.Value
                                                Case "ortsteil"
                                                    Betrieb.Kontakt.Teilort = xmlReader.Value
                                            End Select

                                        Loop While xmlReader.MoveToNextAttribute()
                                    End If
                                End If

                            ElseIf xmlReader.Name = "akteurAendern" Then
                                ' Each akteurAendern element resets the state, the type and the
                                ' key, so a repeated element gives the Betrieb a new GUID each
                                ' time.
                                If xmlReader.HasAttributes Then
                                    xmlReader.MoveToFirstAttribute()
                                    Betrieb.BLand = OGRreader.Länder.NI 'NDS
                                    ' Uses the first BetriebsTyp element.
                                    Betrieb.BetriebsTyp = DModell.Stammdaten.BetriebsTyp.GetElement(0)
                                    Betrieb.BetriebGuidKEY = Guid.NewGuid.ToString()
                                    Dim Strasse As String = ""
                                    Dim Hausnr As String = ""
                                    Do
                                        Select Case xmlReader.Name
                                            Case "name"
                                                Betrieb.Kontakt.Name = xmlReader.Value
                                            Case "vorname"
                                                Betrieb.Kontakt.Vorname = xmlReader.Value
                                            Case "adrStrasse"
                                                Strasse = xmlReader.Value
                                            Case "adrHausnr"
                                                Hausnr = xmlReader.Value
                                            Case "adrOrt"
                                                Betrieb.Kontakt.Ort = xmlReader.Value
                                            Case "adrPLZ"
                                                Betrieb.Kontakt.PLZ = xmlReader.Value
                                            Case "adrOrtsteil"
                                                Betrieb.Kontakt.Teilort = xmlReader.Value
                                            Case "betrEMail"
                                                Betrieb.Kontakt.Email = xmlReader.Value
                                            Case "betrFax"
                                                Betrieb.Kontakt.Fax = xmlReader.Value
                                            Case "betrHandy"
                                                Betrieb.Kontakt.Mobil = xmlReader.Value
                                            Case "betrTelefon"
                                                Betrieb.Kontakt.Telefon = xmlReader.Value
                                            Case "geschlecht"
                                                ' Values other than M and W leave Anrede unchanged.
                                                Select Case xmlReader.Value
                                                    Case "M"
                                                        Betrieb.Kontakt.Anrede = "Herr"
                                                    Case "W"
                                                        Betrieb.Kontakt.Anrede = "Frau"
                                                End Select


                                        End Select

                                    Loop While xmlReader.MoveToNextAttribute()

                                    ' Street and house number are joined with a space. If neither
                                    ' attribute is present, Strasse becomes a single space.
                                    Betrieb.Kontakt.Strasse = Strasse & " " & Hausnr

                                End If
                            ElseIf xmlReader.Name = "absender" Then
                                If xmlReader.HasAttributes Then

                                    Dim ort As String = ""
                                    Dim plz As String = ""
                                    Dim strasse As String = ""
                                    xmlReader.MoveToFirstAttribute()
                                    Do
                                        Select Case xmlReader.Name
                                            Case "ort"
                                                ort = xmlReader.Value
                                            Case "plz"
                                                plz = xmlReader.Value
                                            Case "strasse"
                                                strasse = xmlReader.Value
                                            Case "name"
                                                ' Betrieb.Amt takes at most 50 characters; longer
                                                ' names are cut off.
                                                If xmlReader.Value.Length > 50 Then
                                                    Betrieb.Amt = xmlReader.Value.Substring(0, 50)
                                                Else
                                                    Betrieb.Amt = xmlReader.Value
                                                End If

                                        End Select
                                    Loop While xmlReader.MoveToNextAttribute()

                                    ' Builds street, a line break, then postcode and place, and
                                    ' cuts the result to 255 characters.
                                    Dim s As String = strasse & vbCrLf & plz & " " & ort

                                    If s.Length > 255 Then
                                        Betrieb.AmtAdr = s.Substring(0, 255)
                                    Else
                                        Betrieb.AmtAdr = s
                                    End If


                                End If
                            ElseIf xmlReader.Name.Contains("hauptantrag") Then
                                If xmlReader.HasAttributes Then
                                    xmlReader.MoveToFirstAttribute()
                                    Do
                                        Select Case xmlReader.Name
                                            Case "antragsjahr"
                                                ' A later hauptantrag overwrites the year.
                                                ' flaechenexport only fills it while it is still 0.
                                                Jahr = xmlReader.Value
                                            Case "reg_nr"
                                                ' Drops the first five characters. The next six go
                                                ' to Ortsnummer and the rest to LfdNr; for a
                                                ' 16-character value that is characters 6–11 and
                                                ' 12–16.
                                                Dim s As String = xmlReader.Value.Substring(5)
                                                Betrieb.Ortsnummer = s.Substring(0, 6)
                                                Betrieb.LfdNr = s.Substring(6)

                                        End Select
                                    Loop While xmlReader.MoveToNextAttribute()
                                End If
                            ElseIf xmlReader.Name = "registriernummer" Then
                                ' The reader moves to the first attribute, but no value is read
                                ' from it.
                                If xmlReader.HasAttributes Then
                                    xmlReader.MoveToFirstAttribute()

                                End If

                            ElseIf xmlReader.Name = "flaechenexport" Then
                                ' Used only when no hauptantrag has set the year yet.
                                If Jahr = 0 Then
                                    If xmlReader.HasAttributes Then
                                        xmlReader.MoveToFirstAttribute()
                                        Do
                                            Select Case xmlReader.Name
                                                Case "antragsjahr"
                                                    Jahr = xmlReader.Value
                                            End Select
                                        Loop While xmlReader.MoveToNextAttribute()
                                    End If
                                End If
                            End If
                            ' Recorded after every start element so that the anschrift check works
                            ' for the next one.
                            LetzerElementName = xmlReader.Name
                        Case XmlNodeType.EndElement
                        Case XmlNodeType.Text
                        Case XmlNodeType.XmlDeclaration
                        Case XmlNodeType.Whitespace
                        Case XmlNodeType.SignificantWhitespace
                        Case XmlNodeType.EndEntity

                    End Select

                Loop

            End Using

            ' No year was found in the file, so the user enters it. The suggestion is the current
            ' year from May on and the previous year from January to April; in March, for example,
            ' the box shows last year.
            If Jahr = 0 Then
                Dim f As New fwpAntragsjahr
                If Now.Month > 4 Then
                    f.txJahr.Text = Now.Year
                Else
                    f.txJahr.Text = Now.Year - 1
                End If

                f.ShowDialog()
                ' Takes whatever is left in the text box after the dialog closes.
                Jahr = CInt(f.txJahr.Text)

            End If
            'Mussschlag

            Dim MussSchlag = DModell.Grunddaten.Kulturen.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.KulturKey, 219, Nothing))
            ' Fills defaults on every collected Schlag. MussSchlag is the Kultur looked up from
            ' the fixed value 219 and is used wherever a culture is missing.
            For Each SI As SchlagImport In SchlagListe
                Dim s As Datenmodel.GrundDaten.Schlaege.Schlag = SI.Schlag
                ' Yield starts at 0 and is taken from Hauptkultur below when one exists.
                s.Ertrag = 0
                s.Humusgehalt = DModell.AktuelleSettings.HumusAckerland
                s.Durchwurzelungstiefe = DModell.AktuelleSettings.Durchwurzelungstiefe
                ' Fixed defaults for soil values, set the same way for every Schlag.
                s.Bodenwertzahl = 45
                s.Bodenart = DModell.Stammdaten.Bodenart.GetElement("sL")


                ' Every Schlag gets the single year determined above.
                s.Erntejahr = Jahr
                s.Betrieb = DModell.AktuellerBetrieb

                s.WasserErosion = DModell.Stammdaten.WasserErosion.GetElement(0)
                s.WindErosion = DModell.Stammdaten.WindErosion.GetElement(0)

                ' Yield and the grassland humus value come from the culture.
                If s.Hauptkultur IsNot Nothing Then
                    Dim K As Kultur = s.Hauptkultur

                    s.Betrieb = DModell.AktuellerBetrieb
                    s.Ertrag = K.Ertrag
                    ' A culture category with key "F" switches Humusgehalt from the arable setting
                    ' to the grassland setting.
                    If K.Kulturgruppe.KulturKategorie.Key = "F" Then
                        s.Humusgehalt = DModell.AktuelleSettings.HumusGruenland
                    End If


                    ' A Dauerkultur with no Vorkultur uses itself as Vorkultur; any other culture
                    ' falls back to MussSchlag. In both cases VorVorkultur becomes the
                    ' Hauptkultur.
                    If K.Dauerkultur Then
                        If s.Vorkultur Is Nothing Then
                            s.Vorkultur = K
                        End If
                    Else
                        If s.Vorkultur Is Nothing Then
                            s.Vorkultur = MussSchlag
                        End If
                    End If
                    s.VorVorkultur = K

                Else
                    ' Without a Hauptkultur, MussSchlag fills both fields; Vorkultur is handled by
                    ' the check below.
                    s.Hauptkultur = MussSchlag
                    s.VorVorkultur = MussSchlag

                End If

                ' After this check every Schlag has a Vorkultur, at least MussSchlag.
                If s.Vorkultur Is Nothing Then
                    s.Vorkultur = MussSchlag
                End If
            Next


            ' Only the Betrieb is stored here; the Schlag objects wait for
            ' SkizzenZuordnungSpeichern.
            Betrieb.Speichern(True, True, Nothing)
            ' Listeners are notified only after the Betrieb has been saved.
            RaiseEvent Daten1Geladen()
        End Sub

        ''' <summary>
        ''' Nothing to release, since the XmlReader is closed at the end of the Using block in
        ''' OnImport.
        ''' </summary>
        Public Sub OnClose() Implements IExtendedInvekosImort.OnClose

        End Sub

        ''' <summary>
        '''Eine SHP-Datei, welche Geometrien enthält, die zu den Schlägen des Antrags passen.
        ''' </summary>
        Public Function SHPname() As String Implements IExtendedInvekosImort.SHPname
            ' First looks in the geometrien subfolder of the directory that holds Datei.
            Dim s As String = Path.GetDirectoryName(Datei)

            Dim dtf As String = Path.Combine(s, "geometrien", "teilschlaege.shp")

            If File.Exists(dtf) Then
                Return dtf
            Else
                ' If the file is missing, the user picks it; the filter shows only files named
                ' teilschlaege.shp.
                Dim dlg As New System.Windows.Forms.OpenFileDialog
                With dlg
                    .Filter = "SHP-Dateien teilschlaege.shp|teilschlaege.shp"
                    .FilterIndex = 0
                End With


                If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    Return dlg.FileName
                End If

            End If
            ' Reached when the dialog is cancelled, so callers get Nothing instead of a path.
            Return Nothing

        End Function

        ''' <summary>
        ''' Always False, so this import never asks for its own form.
        ''' </summary>
        Public Function ShowForm() As Boolean Implements IExtendedInvekosImort.ShowForm
            Return False
        End Function
    End Class
End Namespace
