' Imports a semicolon-separated Fiona application export into the data model as parcels, field
' plots and parcel-to-plot assignments, and links each plot to geometry supplied from outside.
' ShowForm sets the year and opens the dialog bound to this object, OnPfadsuchen picks the file,
' and OnImport reads it row by row. OnImport fills two dictionaries with parcels and plots but
' saves only newly created Gemarkungen. Everything else is written when SkizzenZuordnungSpeichern
' runs afterwards, so it must follow OnImport. SHPname finds the matching shapefile next to the
' CSV, unzipping it into a fixed tool folder when the archive is there.
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.IO.Compression
Imports System.Windows.Forms
Imports Datenmodel
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Betriebe
Imports Datenmodel.GrundDaten.Flurstuecke
Imports Datenmodel.GrundDaten.GeoDaten
Imports Datenmodel.GrundDaten.Kulturen
Imports Datenmodel.GrundDaten.Schlaege
Imports Datenmodel.GrundDaten.SchlagFlurstueckeZuOrdnungen
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stammdaten.Bodenarten

Namespace Invekos
Public Class vmFionaImport
    Inherits ViewModelMaster
    Implements IExtendedInvekosImort

    ''' <summary>
    ''' Geometry records matched to plots by id in SkizzenZuordnungSpeichern; when left Nothing,
    ''' plots are saved without geometry.
    ''' </summary>
    Public Property GeoDaten As List(Of GeoData) Implements IExtendedInvekosImort.GeoDaten

    Public Property Jahr As Integer Implements IExtendedInvekosImort.Jahr

    Public Property ImportSchlaege As New List(Of SchlagImport) Implements IExtendedInvekosImort.SchlagListe

    Public Property fFiona As fwpFionaImport
    ''' <summary>
    ''' Before March the previous year is used, so a run in February 2 of a given year picks the
    ''' prior year, and one in March picks the current year. The WPF dialog's nullable result
    ''' becomes the Boolean returned here, and OnClose sets it to True.
    ''' </summary>
    Public Function ShowForm() As Boolean Implements IExtendedInvekosImort.ShowForm
        If Now.Month > 2 Then
            Jahr = Now.Year
        Else
            Jahr = Now.Year - 1
        End If
        ModusListeFüllen()
        fFiona = New fwpFionaImport
        fFiona.DataContext = Me
        Return fFiona.ShowDialog()
    End Function

    ''' <summary>
    ''' Import modes shown in the dialog: key 0 treats the data as unprocessed and shifts the
    ''' harvest year back by one, and key -1 uses it as finished and keeps Jahr.
    ''' </summary>
    Public Property ModusListe As New Dictionary(Of Integer, String)

    Public Property ImportModus As Integer

    Private Sub ModusListeFüllen()
        ModusListe.Add(0, "Unbearbeitete Antragsdaten")
        ModusListe.Add(-1, "Fertig bearbeitete Antragsdaten")
    End Sub

    Public Property EnableImport As Boolean

    Public Property ShowProgress As Boolean

    Private _Schritt As String
    Public Property Schritt As String
        Get
            Return _Schritt
        End Get
        Set(value As String)
            _Schritt = value
            OnPropertyChanged("Schritt")
        End Set
    End Property

    Public Property Datei As String Implements IExtendedInvekosImort.Datei

    Public ReadOnly Property Abgebrochen As Boolean Implements IExtendedInvekosImort.Abgebrochen
        Get
            Return False
        End Get
    End Property

    Public Property UnternehmensNummer As String Implements IExtendedInvekosImort.UnternehmensNummer

    Public Property Ueberspringen As Boolean Implements IExtendedInvekosImort.Ueberspringen

    ''' <summary>
    ''' Datei and EnableImport are plain auto-properties, so the two OnPropertyChanged calls are
    ''' what refresh the bound dialog. Cancelling clears EnableImport but keeps the previous Datei.
    ''' </summary>
    Public Sub OnPfadsuchen()
        Dim openFileDlg As New OpenFileDialog With {
            .Filter = "CSV-Dateien *.csv|*.csv|Daten-Dateien *.daten|*.daten",
            .FilterIndex = 0
        }

        If openFileDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Datei = openFileDlg.FileName
            EnableImport = True
        Else
            EnableImport = False
        End If

        OnPropertyChanged("Datei")
        OnPropertyChanged("EnableImport")

    End Sub

    ''' <summary>
    ''' Builds the archive name from the third dash-separated part of the CSV name. For example,
    ''' "a-b-4711-x.csv" gives "fiona_4711_ETRS89_32N.zip" in the same folder. The file name needs
    ''' at least two dashes, otherwise arr(2) is out of range. Without the archive the user picks a
    ''' .shp directly, and Nothing means no shapefile.
    ''' </summary>
    Public Function SHPname() As String Implements IExtendedInvekosImort.SHPname
        Dim dateiname As String = Path.GetFileName(Datei)

        Dim arr As String() = dateiname.Split("-"c)
        Dim pfad As String = Path.GetDirectoryName(Datei)

        Dim ShPDat As String = "fiona_" & arr(2) & "_ETRS89_32N.zip"


        Dim ShpPfad As String = Path.Combine(pfad, ShPDat)
        If Not File.Exists(ShpPfad) Then
            Dim openFileDlg As New OpenFileDialog With {
                .Filter = "SHP-Dateien fiona_*_ETRS89_32N.shp|*.shp",
                .FilterIndex = 0
            }

            If openFileDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Return openFileDlg.FileName
            Else
                Return Nothing
            End If
        Else
            ' After extraction the returned path points into the fixed import folder rather than
            ' next to the CSV, and assumes the archive holds a .shp named like the zip.
            If UnZipShp(ShpPfad) Then
                Dim shpfile As String = "fiona_" & arr(2) & "_ETRS89_32N.shp"
                Return Path.Combine("C:\GIStools\ProFlura\Import", shpfile)
            Else
                Return Nothing
            End If
        End If

    End Function

    ''' <summary>
    ''' The presence of ogr2ogr.exe is taken as the sign that the GIS tools are installed. Without
    ''' it nothing is extracted and the caller gets False.
    ''' </summary>
    Private Function UnZipShp(Pfad As String) As Boolean
        If File.Exists("C:\GIStools\ProFlura\bin\ogr2ogr.exe") Then

            Dim tempDir As String = "C:\GIStools\ProFlura\Import"
            ' The folder is wiped and recreated because ExtractToDirectory throws when a file it
            ' would write already exists, so a second import of the same archive would fail
            ' otherwise.
            If Directory.Exists(tempDir) Then
                Directory.Delete(tempDir, True)
            End If
            Directory.CreateDirectory(tempDir)

            ZipFile.ExtractToDirectory(Pfad, tempDir)

            Return True
        Else
            MsgBox("GIS-Tools sind nicht verfügbar. Bitte insatllieren!", MsgBoxStyle.Information)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Columns are read mostly by fixed position (6–17 and 22); only name, geometry id and the two
    ''' use codes are located through the header. Rows with 22 or fewer fields are ignored.
    ''' </summary>
    Public Sub OnImport() Implements IExtendedInvekosImort.OnImport
        ShowProgress = True
        OnPropertyChanged("ShowProgress")
        EnableImport = False
        OnPropertyChanged("EnableImport")

        Using reader = New StreamReader(Datei)

        Dim import As Boolean = True

        ' Mode 0 clears import, which lowers the harvest year by one and changes how the use codes
        ' are read below.
        If ImportModus = 0 Then
            import = False
        End If

        Dim EingabeZeile As String
        Dim HeaderZeile As Integer = 0
        Dim RohdatenSpaltBez As Integer
        Dim RDHautnutzung As Integer
        Dim RDVornutzung As Integer

        Dim geoID As Integer

        ' Example: Jahr 2 with mode 0 gives the previous harvest year, and with mode -1 gives Jahr
        ' itself.
        Dim Erntejahr As Integer = Jahr
        If Not import Then
            Erntejahr -= 1
        End If


        ' The number of farms goes into every plot id, so the same CSV imported while a different
        ' number of farms exists yields different plot ids.
        Dim AnzBetriebe As Integer = DModell.Grunddaten.Betriebe.BetriebsListe.Count

        ' Gemarkung and Flurstueck live outside the loop, so a row whose column 7 is not numeric
        ' reuses the values set by an earlier row.
        Dim Gemarkung As Datenmodel.GrundDaten.Gemarkungen.Gemarkung = Nothing
        Dim Flurstueck As Datenmodel.GrundDaten.Flurstuecke.Flurstueck = Nothing
        Dim Schlag As SchlagImport

        Do
            HeaderZeile += 1
            EingabeZeile = reader.ReadLine()

            'überschriften @Zeile 1 herausfiltern
            If HeaderZeile = 1 Then
                Dim temparr As String()
                temparr = EingabeZeile.Split(";"c)

                Dim n As Integer

                For n = 0 To temparr.Length - 1
                    Select Case temparr(n)
                        Case "Bezeichnung"
                            RohdatenSpaltBez = n
                        Case "GeometrieId"
                            geoID = n

                        Case "Nutzungscode"

                            RDHautnutzung = n
                        Case "NutzungscodeVJ"

                            RDVornutzung = n

                    End Select
                Next

            Else

                ' The last ReadLine returns Nothing, which skips this branch and ends the loop.
                If EingabeZeile IsNot Nothing AndAlso EingabeZeile.Split(";"c).Length > 22 Then

                    Dim DPRohdaten0 As String()
                    DPRohdaten0 = EingabeZeile.Split(";"c)

                    If DPRohdaten0.Length > 0 Then

                        If IsNumeric(DPRohdaten0(7)) Then

                            ' The Gemarkung id is derived from its number, so the lookup and a
                            ' newly created record share the same id. CreateNewId is followed by
                            ' overwriting Id with that derived value, and a new Gemarkung is saved
                            ' at once, unlike parcels and plots.
                            Gemarkung = DModell.Grunddaten.Gemarkungen(Datenmodel.Stuff.KeyFunktionen.GetUUIDfromValue(Datenmodel.Stuff.KeyFunktionen.UUIDArt.Gemarkung, DPRohdaten0(7), Nothing)) 'erst gültige Gemarkungsnummern berücksichtigen
                            If Gemarkung Is Nothing Then
                                Gemarkung = New Datenmodel.GrundDaten.Gemarkungen.Gemarkung(DModell.Grunddaten.Gemarkungen)
                                Gemarkung.Bundesland = DPRohdaten0(6)
                                Gemarkung.Name = DPRohdaten0(8)
                                Gemarkung.GemarkungsNr = DPRohdaten0(7)

                                Gemarkung.CreateNewId()
                                Gemarkung.Id = Datenmodel.Stuff.KeyFunktionen.GetUUIDfromValue(Datenmodel.Stuff.KeyFunktionen.UUIDArt.Gemarkung, DPRohdaten0(7), Nothing)
                                Gemarkung.Speichern(True, True, Nothing)
                            End If
                            ' Parcel id is derived from Gemarkung number, Flur, parcel number and
                            ' sub-number. FSMap collects both parcels already in the model and new
                            ' ones, so a parcel appearing on several rows is created once and
                            ' accumulates area.
                            Dim FSID As System.Guid = Datenmodel.Stuff.KeyFunktionen.ImportGuid(DPRohdaten0(7), DPRohdaten0(9).Trim, DPRohdaten0(10), DPRohdaten0(11), Datenmodel.Stuff.KeyFunktionen.UUIDArt.Flurstueck)
                            Flurstueck = DModell.Grunddaten.Flurstuecke(FSID)
                            If Flurstueck IsNot Nothing AndAlso Not FSMap.ContainsKey(Flurstueck.Id.Value) Then
                                FSMap.Add(Flurstueck.Id.Value, Flurstueck)
                            End If
                            If Flurstueck Is Nothing AndAlso FSMap.ContainsKey(FSID) Then
                                Flurstueck = FSMap(FSID)
                            End If
                            If Flurstueck Is Nothing Then
                                Flurstueck = New Datenmodel.GrundDaten.Flurstuecke.Flurstueck(DModell.Grunddaten.Flurstuecke)
                                Flurstueck.CreateNewId()
                                Flurstueck.Eigentuemer = DModell.Grunddaten.Eigentuemer(Datenmodel.Stuff.KeyFunktionen.GetUUIDfromValue(Datenmodel.Stuff.KeyFunktionen.UUIDArt.Eigentuemer, 1, Nothing))
                                Flurstueck.Id = FSID

                                ' With no name in column 12, one is composed from its parts. For
                                ' example, Flur "3", number "120" and sub-number "2" give "Flur 3
                                ' - 120/2"; a non-numeric Flur or sub-number part is left out.
                                If String.IsNullOrWhiteSpace(DPRohdaten0(12)) Then

                                    Dim temp As String = ""
                                    If IsNumeric(DPRohdaten0(9)) Then temp = "Flur " & DPRohdaten0(9) & " - "
                                    temp &= DPRohdaten0(10)

                                    If IsNumeric(DPRohdaten0(11)) Then temp &= "/" & DPRohdaten0(11)
                                    Flurstueck.Name = temp
                                Else
                                    Flurstueck.Name = DPRohdaten0(12)
                                End If
                                Flurstueck.Gemarkung = Gemarkung

                                If IsNumeric(DPRohdaten0(9)) Then Flurstueck.FlurNr = DPRohdaten0(9)
                                If Not String.IsNullOrWhiteSpace(DPRohdaten0(10)) Then Flurstueck.FlurstuecksNr = DPRohdaten0(10)
                                If IsNumeric(DPRohdaten0(11)) Then Flurstueck.UnterNr = DPRohdaten0(11)
                                If Not String.IsNullOrWhiteSpace(DPRohdaten0(13)) Then Flurstueck.KatasterFlaeche = DPRohdaten0(13)
                                ' Gross area prefers column 14 and falls back to the cadastral
                                ' area in column 13.
                                If IsNumeric(DPRohdaten0(14)) Then
                                    Flurstueck.BruttoFlaeche = DPRohdaten0(14)
                                Else
                                    If Not String.IsNullOrWhiteSpace(DPRohdaten0(13)) Then Flurstueck.BruttoFlaeche = DPRohdaten0(13)
                                End If

                                ' New parcels are only cached here and are saved later in
                                ' SkizzenZuordnungSpeichern.
                                FSMap.Add(FSID, Flurstueck)
                            End If
                        End If
                    End If


                    'Schlagdaten
                    Dim SID As System.Guid = Datenmodel.Stuff.KeyFunktionen.ImportGuid(Erntejahr, "", DPRohdaten0(15), AnzBetriebe, Datenmodel.Stuff.KeyFunktionen.UUIDArt.Schlag)
                    ' The plot id comes from harvest year, plot number in column 15 and farm
                    ' count. Rows with the same plot number become one plot carrying several
                    ' parcel assignments.
                    If Not SchlagMap.ContainsKey(SID) Then
                        Schlag = New SchlagImport With {.Schlag = New Datenmodel.GrundDaten.Schlaege.Schlag(DModell.Grunddaten.Schlaege)}
                        Schlag.Schlag.AnzeigeOptionen = DModell.Grunddaten.SchlagAnzeigeOptionen

                        'Hangnneigung
                        Schlag.Schlag.Wasserfuehrung = DModell.Stammdaten.Wasserfuehrung.GetElement(0)
                        Schlag.Schlag.Hangneigung = DModell.Stammdaten.Hangneigung.GetElement(0)

                        Schlag.Schlag.CreateNewId()
                        ' Overwrites the random id from CreateNewId with the same derived value as
                        ' SID, so the saved plot keeps the key used in SchlagMap.
                        Schlag.Schlag.Id = Datenmodel.Stuff.KeyFunktionen.ImportGuid(Erntejahr, "", DPRohdaten0(15), AnzBetriebe, Datenmodel.Stuff.KeyFunktionen.UUIDArt.Schlag)
                        Schlag.Schlag.Betrieb = DModell.AktuellerBetrieb

                        Schlag.Schlag.Gemarkung = Gemarkung
                        Schlag.Schlag.Erntejahr = Erntejahr
                        Schlag.Schlag.Name = DPRohdaten0(RohdatenSpaltBez)
                        If Not String.IsNullOrWhiteSpace(DPRohdaten0(15)) Then Schlag.Schlag.SchlagNr = DPRohdaten0(15)
                        ' A numeric column 6 sets the state directly. Otherwise a FLIK longer than
                        ' 6 characters is stored, and its BY, HE or RP letters pick the state; for
                        ' other codes no state is set.
                        If IsNumeric(DPRohdaten0(6)) Then
                            Schlag.Schlag.Bundesland = DPRohdaten0(6)
                        Else

                            If DPRohdaten0(4).Length > 6 Then
                                Schlag.Schlag.FLIK = DPRohdaten0(4)
                                If Schlag.Schlag.FLIK.Contains("BY") Then
                                    Schlag.Schlag.Bundesland = OGRreader.Länder.BY 'Bayern
                                Else
                                    If Schlag.Schlag.FLIK.Contains("HE") Then
                                        Schlag.Schlag.Bundesland = OGRreader.Länder.HE 'Hessen
                                    Else
                                        If Schlag.Schlag.FLIK.Contains("RP") Then
                                            Schlag.Schlag.Bundesland = OGRreader.Länder.RLP 'Rheinland-Pfalz
                                        End If
                                    End If
                                End If
                            End If

                        End If

                        ' Soil values are not in the file, so fixed defaults are used:
                        ' Bodenwertzahl 45 and soil type "sL".
                        Schlag.Schlag.Bodenwertzahl = 45
                        Schlag.Schlag.Bodenart = DModell.Stammdaten.Bodenart.GetElement("sL")

                        'Fehlende Kultur
                        Dim FeldFrei = DModell.Grunddaten.Kulturen(Datenmodel.Stuff.KeyFunktionen.GetUUIDfromValue(Datenmodel.Stuff.KeyFunktionen.UUIDArt.Kultur, 219, Nothing))

                        Schlag.Schlag.Durchwurzelungstiefe = DModell.AktuelleSettings.Durchwurzelungstiefe
                        Dim K As Kultur = Nothing
                        Dim KV As Kultur = Nothing
                        ' With finished data the previous-year code gives the preceding crop and
                        ' the current code the main crop. With unprocessed data the previous-year
                        ' code only serves as a fallback for the main crop, and KV stays Nothing.
                        If import Then
                            If IsNumeric(DPRohdaten0(RDVornutzung)) Then
                                KV = DModell.Grunddaten.Kulturen.KulturListe.Values.FirstOrDefault(Function(K1 As Kultur)
                                                                                                       Return K1.AntragsCode = DPRohdaten0(RDVornutzung)
                                                                                                   End Function)
                            End If

                            If IsNumeric(DPRohdaten0(RDHautnutzung)) Then
                                K = DModell.Grunddaten.Kulturen.KulturListe.Values.FirstOrDefault(Function(K1 As Kultur)
                                                                                                      Return K1.AntragsCode = DPRohdaten0(RDHautnutzung)
                                                                                                  End Function)
                            End If
                        Else
                            If IsNumeric(DPRohdaten0(RDHautnutzung)) Then
                                K = DModell.Grunddaten.Kulturen.KulturListe.Values.FirstOrDefault(Function(K1 As Kultur)
                                                                                                      Return K1.AntragsCode = DPRohdaten0(RDHautnutzung)
                                                                                                  End Function)
                            End If

                            If K Is Nothing Then
                                If IsNumeric(DPRohdaten0(RDVornutzung)) Then
                                    K = DModell.Grunddaten.Kulturen.KulturListe.Values.FirstOrDefault(Function(K1 As Kultur)
                                                                                                          Return K1.AntragsCode = DPRohdaten0(RDVornutzung)
                                                                                                      End Function)
                                End If
                            End If

                        End If
                        ' Without a matched main crop, humus is set to 3 and yield to 0, and only
                        ' a matched preceding crop survives.
                        If K Is Nothing Then
                            Schlag.Schlag.Hauptkultur = FeldFrei
                            Schlag.Schlag.Vorkultur = If(KV Is Nothing, FeldFrei, KV)
                            Schlag.Schlag.VorVorkultur = FeldFrei

                            Schlag.Schlag.Humusgehalt = 3
                            Schlag.Schlag.Ertrag = 0
                        Else
                            Schlag.Schlag.Hauptkultur = K
                            Schlag.Schlag.StrohBergen = K.HatErnterest

                            ' Category key "F" selects the grassland humus setting; every other
                            ' category uses the arable one.
                            If K.Kulturgruppe.KulturKategorie.Key = "F" Then 'Grünland
                                Schlag.Schlag.Humusgehalt = DModell.AktuelleSettings.HumusGruenland
                            Else 'Ackerland
                                Schlag.Schlag.Humusgehalt = DModell.AktuelleSettings.HumusAckerland
                            End If

                            Schlag.Schlag.Ertrag = K.Ertrag

                            ' A permanent crop is entered as its own preceding and pre-preceding
                            ' crop.
                            If K.Dauerkultur Then
                                Schlag.Schlag.VorVorkultur = K
                                Schlag.Schlag.Vorkultur = K
                            Else
                                If KV Is Nothing Then
                                    Schlag.Schlag.Vorkultur = FeldFrei
                                Else
                                    Schlag.Schlag.Vorkultur = KV
                                End If
                                Schlag.Schlag.VorVorkultur = FeldFrei
                            End If

                        End If

                        If IsNumeric(DPRohdaten0(22)) Then
                            Schlag.Schlag.Ansaatjahr = DPRohdaten0(22)
                        End If

                        ' Fresh collection per plot, so rows merged into the same plot append to
                        ' it below.
                        Schlag.Schlag.FlurstueckZuordnungen = New ObservableCollection(Of SchlagFlurstueckZuOrdnung)

                        ' An empty geometry column leaves GeoID at its default, and
                        ' SkizzenZuordnungSpeichern then matches only a geometry with that id. A
                        ' non-empty value that is not a GUID makes Guid.Parse throw.
                        If DPRohdaten0(geoID).Length > 0 Then Schlag.GeoID = Guid.Parse(DPRohdaten0(geoID))
                        SchlagMap.Add(SID, Schlag)
                    Else
                        Schlag = SchlagMap(SID)
                    End If

                    ' Runs for every accepted row, new or merged plot. Column 17 is the part of
                    ' the parcel used by this plot. For example, two rows for the same plot and
                    ' parcel with 1.5 and 2.0 add two assignments and raise the parcel's
                    ' NutzFlaeche by 3.5.
                    Dim FSGröße As Double = DPRohdaten0(17)
                    Flurstueck.NutzFlaeche += FSGröße

                    Dim FSZ As New SchlagFlurstueckZuOrdnung(DModell.Grunddaten.SchlagFlurstueckZuordnung)
                    FSZ.Schlag = Schlag.Schlag
                    FSZ.Flurstueck = Flurstueck
                    FSZ.Flaeche = FSGröße
                    Schlag.Schlag.FlurstueckZuordnungen.Add(FSZ)

                End If
            End If

        Loop Until IsNothing(EingabeZeile)
        End Using

        ' Signals that reading is finished; the parcels and plots are still unsaved in FSMap and
        ' SchlagMap at this point.
        RaiseEvent Daten1Geladen()

    End Sub

    ''' <summary>
    ''' Setting DialogResult closes the modal dialog and makes ShowForm return True.
    ''' </summary>
    Public Sub OnClose() Implements IExtendedInvekosImort.OnClose
        If Not fFiona Is Nothing Then
            fFiona.DialogResult = True
        End If
    End Sub

    ''' <summary>
    ''' Saves every cached parcel first, then every plot. With geometry present, each plot's record
    ''' is looked up by GeoID and saved before the plot that references it. A plot without a
    ''' matching record gets its GeoDaten set to Nothing.
    ''' </summary>
    Public Sub SkizzenZuordnungSpeichern() Implements IExtendedInvekosImort.SkizzenZuordnungSpeichern
        For Each FS In FSMap.Values
            FS.Speichern(True, True, Nothing)
        Next

        If GeoDaten Is Nothing Then
            For Each S In SchlagMap.Values
                S.Schlag.Speichern(True, True, Nothing)
            Next
        Else
            For Each S As SchlagImport In SchlagMap.Values
                Dim GD As GeoData = GeoDaten.FirstOrDefault(Function(G) G.Id = S.GeoID)
                If GD IsNot Nothing Then
                    GD.Speichern(True, True, Nothing)
                End If
                S.Schlag.GeoDaten = GD
                S.Schlag.Speichern(True, True, Nothing)
            Next
        End If

    End Sub

    Public Event Daten1Geladen() Implements IExtendedInvekosImort.Daten1Geladen

    Public SchlagListe As New List(Of Datenmodel.GrundDaten.Schlaege.Schlag)
    ''' <summary>
    ''' Parcels keyed by their derived id, filled by OnImport and saved in
    ''' SkizzenZuordnungSpeichern.
    ''' </summary>
    Private FSMap As New Dictionary(Of Guid, Datenmodel.GrundDaten.Flurstuecke.Flurstueck)

    ''' <summary>
    ''' Plots keyed by the derived plot id, so repeated plot numbers in the file merge into one
    ''' entry.
    ''' </summary>
    Private SchlagMap As New Dictionary(Of Guid, SchlagImport)
End Class
End Namespace
