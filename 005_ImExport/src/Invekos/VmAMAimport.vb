' Reads an XML field-plot export in one streaming pass, creating a SchlagImport with a new Schlag
' for each field number or sub-plot number, and gathering cadastral shares, usage codes, net areas
' and the application year along the way. A second pass in OnImport gives every Schlag default
' soil values, maps its usage code to a culture through GetKultur, and links each cadastral share
' to a Flurstueck that is found or created under a Gemarkung from GetGemeinde. Daten1Geladen is
' raised once both passes finish. OnImport does not save the Schlag objects;
' SkizzenZuordnungSpeichern saves them after attaching GeoDaten through the RefID set during
' parsing, so GeoDaten must be filled before it is called.
Imports Datenmodel
Imports Datenmodel.Stuff

Namespace Invekos
Public Class VmAMAimport
    Inherits ViewModelMaster
    Implements IExtendedInvekosImort

    Public Property GeoDaten As List(Of Datenmodel.GrundDaten.GeoDaten.GeoData) Implements IInvekosImort.GeoDaten
    Public Property Datei As String Implements IInvekosImort.Datei

    Public Event Daten1Geladen() Implements IExtendedInvekosImort.Daten1Geladen

    Public Sub SkizzenZuordnungSpeichern() Implements IInvekosImort.SkizzenZuordnungSpeichern

        ' Each imported plot is matched to its geometry by turning its RefID into a SchlagID UUID.
        ' For example, RefID 121 matches the GeoData whose Id is that UUID. The geometry is saved
        ' only if one was found, and the Schlag only if it has a positive area.
        For Each SI As Invekos.SchlagImport In SchlagListe
            'GeoData
            SI.Schlag.GeoDaten = GeoDaten.FirstOrDefault(Function(G) G.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.SchlagID, SI.RefID))
            If SI.Schlag.GeoDaten IsNot Nothing Then SI.Schlag.GeoDaten.Speichern()
            If SI.Schlag.Flaeche > 0 Then SI.Schlag.Speichern()
        Next
    End Sub

    Public Property SchlagListe As New List(Of Invekos.SchlagImport) Implements IInvekosImort.SchlagListe
    Public bAktuellesJahr As Boolean
    Public Property Jahr As Integer Implements IExtendedInvekosImort.Jahr
    ''' <summary>
    ''' Der Import wurde durch den Benutzer abgebrochen
    ''' </summary>
    Public ReadOnly Property Abgebrochen As Boolean Implements IInvekosImort.Abgebrochen

    Public Property UnternehmensNummer As String Implements IInvekosImort.UnternehmensNummer
    Public Property Ueberspringen As Boolean Implements IInvekosImort.Ueberspringen

    ''' <summary>
    ''' Filled from usage-code descriptions while parsing, keyed by the last numeric usage code
    ''' seen.
    ''' </summary>
    Private KulturListe As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' Cache of Gemarkungen keyed by cadastral community number, so GetGemeinde returns the same
    ''' object for the same number within one import.
    ''' </summary>
    Private GemListe As New Dictionary(Of Integer, GrundDaten.Gemarkungen.Gemarkung)
    Public Sub OnImport() Implements IInvekosImort.OnImport
        ' Any file not ending in .xml (checked case-insensitively) is treated as a cancelled
        ' import, and Abgebrochen is set.
        If Datei.ToLower.EndsWith(".xml") = True Then

            'reader ist ein XMLReader
            Dim reader As Xml.XmlReader = Xml.XmlReader.Create(Datei)

            bAktuellesJahr = True

            Dim Schlag As Grunddaten.Schlaege.Schlag
            Dim SI As Invekos.SchlagImport
            Dim KI As Invekos.KatasterDaten

            ' Saved at the end of the import, after all plots are processed.
            Dim Betrieb As Grunddaten.Betriebe.Betrieb = DModell.Grunddaten.Betriebe.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Betriebe, 1))

            Dim Pfad As String = ""
            Dim E1 As String = ""
            Dim BetrName As String = ""

            Dim IsFSNr As Boolean
            Dim iVal As Integer
            Dim sVal As Integer

            'Jetzt nach Element Ausschau halten
            Try
            ' Pfad collects the names of the open elements, separated by spaces, and is cleared
            ' after each recognised text node. E1 keeps the last recognised path with its trailing
            ' space, so later text can be interpreted by what came before it.
            While reader.Read()
                Select Case reader.NodeType
                    Case Xml.XmlNodeType.Element                        '<item> wurde erkannt
                        Pfad &= reader.Name & " "
                        ' These container elements start a fresh path, so the paths under them are
                        ' matched without their parent prefix.
                        If Pfad = "feldstuecke " Or Pfad = "flaeche " Or Pfad = "geometrie " Then Pfad = ""

                    Case Xml.XmlNodeType.Text                           'Inhalt wurde erkannt

                        Select Case Pfad.Trim
                            Case "grundstuecksanteile", "betriebsnummer", "gml:Polygon gml:exterior gml:LinearRing gml:posList", "codes", "flaeche_brutto", "feldstuecksliste hauptbetriebsnummer",
                            "bbknummer", "rechtsverhaeltnis", "begruenungsvariante code", "gml:interior gml:LinearRing gml:posList", "sorte bezeichnung"
                                ' These paths are only remembered in E1; their values are not
                                ' stored, but a following "bezeichnung" uses E1 to decide what it
                                ' names.
                                E1 = Pfad
                                Pfad = ""
                            Case "feldstueck nummer", "grundstuecksanteile feldstueck nummer"
                                ' A field number starts a new plot. sVal keeps the number for
                                ' building RefIDs from the sub-plot numbers that follow.
                                SI = New SchlagImport
                                SchlagListe.Add(SI)
                                Schlag = New Grunddaten.Schlaege.Schlag(DModell.Grunddaten.Schlaege)
                                SI.Schlag = Schlag
                                SI.Schlag.CreateNewId()
                                SI.Schlag.SchlagNr = reader.Value
                                sVal = reader.Value
                                E1 = Pfad
                                Pfad = ""
                            Case "gml:Point gml:pos"
                                Pfad = ""
                            Case "bezeichnung"
                                ' The meaning of a description depends on the previous recognised
                                ' path. After a field number it replaces a numeric SchlagNr; after
                                ' a usage code it names that code; after the farm number it
                                ' becomes the plot name and the name given to later sub-plots.
                                If E1 = "feldstueck nummer " AndAlso IsNumeric(reader.Value) Then
                                    SI.Schlag.SchlagNr = reader.Value                       'Fälschlicherweise wurde die SchlagNr als String ausgegeben
                                ElseIf (E1 = "nutzungsart code ") Then
                                    KulturListe(iVal) = reader.Value
                                ElseIf (E1.Trim = "betriebsnummer") Then
                                    SI.Schlag.Name = reader.Value
                                    BetrName = reader.Value
                                End If

                                Pfad = ""
                                E1 = ""
                            Case "nutzungsart code"

                                ' Non-numeric codes are ignored, so the plot keeps its earlier
                                ' Kultur and the next description is not added to KulturListe.
                                If IsNumeric(reader.Value) Then
                                    SI.Kultur = reader.Value
                                    iVal = reader.Value
                                    E1 = Pfad
                                End If

                                Pfad = ""
                            Case "flaeche_netto"
                                ' The dot decimal separator is swapped for a comma before the
                                ' implicit conversion. "2.5" becomes "2,5", which reads as 2.5
                                ' where the comma is the decimal separator.
                                SI.Schlag.Flaeche = reader.Value.Replace(".", ",")
                                Pfad = ""
                            Case "schlag nummer", "schlaege schlag nummer", "grundstuecksanteile schlag nummer"
                                ' Sub-plot 1 stays on the field's own Schlag; a higher sub-plot
                                ' number gets its own Schlag. For field 12 and sub-plot 3, the new
                                ' SchlagNr is 12*10+3 = 123, and the following shares and codes go
                                ' to this plot.
                                If reader.Value > 1 Then
                                    Dim shad As New SchlagImport
                                    shad.Schlag = New Grunddaten.Schlaege.Schlag(DModell.Grunddaten.Schlaege)
                                    shad.Schlag.CreateNewId()
                                    shad.Schlag.SchlagNr = Schlag.SchlagNr * 10 + reader.Value
                                    shad.Schlag.Name = BetrName
                                    SchlagListe.Add(shad)
                                    SI = shad
                                End If
                                ' RefID joins the field and sub-plot numbers the same way, for
                                ' example 12 and 1 give 121. SkizzenZuordnungSpeichern uses it to
                                ' find the geometry.
                                SI.RefID = sVal * 10 + reader.Value
                                Pfad = ""
                            Case "grundstueck katastralgemeindenummer", "grundstuecksanteile grundstueck katastralgemeindenummer"
                                ' A numeric community number opens a new cadastral entry. A
                                ' non-numeric one sets IsFSNr, so the following share area and
                                ' parcel number are skipped.
                                If IsNumeric(reader.Value) Then
                                    IsFSNr = False
                                    KI = New KatasterDaten
                                    SI.KatasterInfo.Add(KI)
                                    KI.Gemarkung = reader.Value
                                Else
                                    IsFSNr = True
                                End If
                                Pfad = ""
                            Case "anteilsflaeche"
                                If Not IsFSNr Then
                                    KI.Fläche = reader.Value.Replace(".", ",")
                                End If
                                Pfad = ""
                            Case "nummer"
                                If Not IsFSNr Then
                                    KI.FSNummer = reader.Value
                                End If
                                Pfad = ""

                            Case "foerderart"
                                ' Everything after the first three characters of the funding type
                                ' is read as the year.
                                Jahr = reader.Value.Substring(3)
                                Pfad = ""

                        End Select

                End Select

            End While
            Finally
                reader.Close()
            End Try


            ' If no funding type supplied a year, the user is asked for one in a dialog, and its
            ' text box is converted to the year.
            If Jahr = 0 Then
                Dim fw As New fwpAntragsjahr

                fw.ShowDialog()
                Jahr = fw.txJahr.Text
            End If

            Dim Weide As Grunddaten.Kulturen.Kultur = DModell.Grunddaten.Kulturen.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kulturen, 219))
            Dim Eigner As Grunddaten.Eigentuemer.Eigner = DModell.Grunddaten.Eigentuemer.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Eigentuemer, 1))

            ' Second pass: every plot gets default yield, humus, rooting depth, soil index 45 and
            ' soil type "sL", then culture-dependent values.
            For Each SI In SchlagListe
                Dim Sc As Grunddaten.Schlaege.Schlag = SI.Schlag
                Sc.Ertrag = 0
                Sc.Humusgehalt = DModell.AktuelleSettings.HumusAckerland
                Sc.Durchwurzelungstiefe = DModell.AktuelleSettings.Durchwurzelungstiefe
                Sc.Bodenwertzahl = 45
                Sc.Bodenart = DModell.Stammdaten.Bodenart.GetElement("sL")
                Sc.Erntejahr = Jahr
                Sc.Betrieb = DModell.AktuellerBetrieb

                Sc.Hauptkultur = GetKultur(SI.Kultur)
                Sc.Betrieb = DModell.AktuellerBetrieb

                ' A known culture supplies the yield, and grassland humus for category "G". A
                ' permanent crop becomes its own previous crop; any other culture gets Weide.
                ' Unmapped codes fall back to Weide for the main and earlier crops.
                If Sc.Hauptkultur IsNot Nothing Then
                    With Sc.Hauptkultur
                        Sc.Ertrag = .Ertrag

                        If .Kulturgruppe.KulturKategorie.Key = "G" Then Sc.Humusgehalt = DModell.AktuelleSettings.HumusGruenland

                        If .Dauerkultur Then
                            If Sc.Vorkultur Is Nothing Then Sc.Vorkultur = Sc.Hauptkultur
                        Else
                            If Sc.Vorkultur Is Nothing Then Sc.Vorkultur = Weide
                        End If
                    End With

                    Sc.VorVorkultur = Sc.Hauptkultur
                Else
                    Sc.Hauptkultur = Weide
                    Sc.VorVorkultur = Weide
                End If

                If Sc.Vorkultur Is Nothing Then Sc.Vorkultur = Weide

                For Each KI In SI.KatasterInfo

                    ' An existing parcel matches only by number, sub-number and the very Gemarkung
                    ' object from GetGemeinde. This relies on the GemListe cache handing back the
                    ' same instance for the same number.
                    Dim FS As GrundDaten.Flurstuecke.Flurstueck = DModell.Grunddaten.Flurstuecke.FlurstuecksListe.Values.Where(Function(F) F.FlurstuecksNr = KI.Nummer AndAlso F.UnterNr = KI.UnterNr AndAlso F.Gemarkung Is GetGemeinde(KI.Gemarkung)).FirstOrDefault

                    ' A new parcel takes the share area as its cadastral, usable and gross area.
                    ' An existing parcel has the share added to each, so shares from several plots
                    ' add up on one parcel.
                    If FS Is Nothing Then
                        FS = New GrundDaten.Flurstuecke.Flurstueck(DModell.Grunddaten.Flurstuecke)
                        FS.CreateNewId()
                        FS.Gemarkung = GetGemeinde(KI.Gemarkung)
                        FS.Name = "FS " & KI.FSNummer
                        FS.KatasterFlaeche = KI.Fläche
                        FS.NutzFlaeche = KI.Fläche
                        FS.BruttoFlaeche = KI.Fläche
                        FS.FlurstuecksNr = KI.Nummer
                        FS.UnterNr = KI.UnterNr
                        FS.Eigentuemer = Eigner

                        FS.Speichern()
                    Else
                        FS.BruttoFlaeche += KI.Fläche
                        FS.NutzFlaeche += KI.Fläche
                        FS.KatasterFlaeche += KI.Fläche

                        FS.Speichern()
                    End If


                    'Jetzt Flurstücke zuordnen
                    Dim SFZ As New GrundDaten.SchlagFlurstueckeZuOrdnungen.SchlagFlurstueckZuordnung(DModell.Grunddaten.SchlagFlurstueckZuordnung)
                    SFZ.CreateNewId()
                    SFZ.Schlag = Sc
                    SFZ.Flaeche = KI.Fläche
                    SFZ.Flurstueck = FS

                    If Sc.FlurstueckZuordnungen Is Nothing Then Sc.FlurstueckZuordnungen = New ObjectModel.ObservableCollection(Of GrundDaten.SchlagFlurstueckeZuOrdnungen.SchlagFlurstueckZuordnung)
                    Sc.FlurstueckZuordnungen.Add(SFZ)
                Next

            Next

            Betrieb.Speichern()

            RaiseEvent Daten1Geladen()
        Else
            _Abgebrochen = True
        End If

    End Sub

    Private Function GetGemeinde(Nummer As Integer) As GrundDaten.Gemarkungen.Gemarkung
        ' Only this cache is checked. The first request for a number creates, names and saves a
        ' new Austrian Gemarkung, and later requests return that same object.
        If GemListe.ContainsKey(Nummer) = False Then
            ' Liste enthält die Gemarkung nicht

            Dim Gem As New GrundDaten.Gemarkungen.Gemarkung(DModell.Grunddaten.Gemarkungen)

            Gem.GemarkungsNr = Nummer
            Gem.Name = "Gemeinde " & Nummer
            Gem.Bundesland = OGRreader.Länder.AT 'Österreich

            Gem.CreateNewId()
            Gem.Speichern()
            GemListe.Add(Nummer, Gem)
        End If


        Return GemListe(Nummer)
    End Function

    ''' <summary>
    ''' Maps a usage code from the file to an internal culture key. Codes not listed return Nothing,
    ''' which OnImport replaces with Weide.
    ''' </summary>
    Friend Function GetKultur(KNummer As Integer) As GrundDaten.Kulturen.Kultur
        Dim HNR As Integer
        Select Case KNummer
            Case 634
                HNR = 42
            Case 138
                HNR = 16
            Case 142
                HNR = 22
            Case 308
                HNR = 29
            Case 155
                HNR = 8
            Case 212
                HNR = 27
            Case 145
                HNR = 4
            Case 701
                HNR = 55
            Case 716
                HNR = 56
            Case 721
                HNR = 289
            Case 771
                HNR = 49
            Case Else
                Return Nothing
        End Select

        Return DModell.Grunddaten.Kulturen.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kulturen, HNR))

    End Function


    Public Sub OnClose() Implements IInvekosImort.OnClose

    End Sub

    ''' <summary>
    ''' Looks for geometrien/teilschlaege.shp beside the XML file. If it is not there, the user
    ''' picks a shapefile, and Nothing is returned when the dialog is cancelled.
    ''' </summary>
    Public Function SHPname() As String Implements IExtendedInvekosImort.SHPname
        Dim Pfad As String = IO.Path.GetDirectoryName(Datei)

        Dim shpDatei As String = IO.Path.Combine(Pfad, "geometrien", "teilschlaege.shp")

        If IO.File.Exists(shpDatei) Then

            Return shpDatei
        Else

            Dim ofd As New System.Windows.Forms.OpenFileDialog
            With ofd
                .Filter = "SHP-Dateien *.shp|*.shp"
                .FilterIndex = 0

                If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    Return .FileName
                Else
                    Return Nothing
                End If
            End With
        End If
    End Function

    ''' <summary>
    ''' Always returns False.
    ''' </summary>
    Public Function ShowForm() As Boolean Implements Invekos.IInvekosImort.ShowForm
        Return False
    End Function

End Class

End Namespace
