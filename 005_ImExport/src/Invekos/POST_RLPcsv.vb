' Imports parcel (Flurstück) data from semicolon-separated CSV exports into the data model. It
' creates any missing Gemarkung and Flurstück records, and for two of the three formats it links
' parcels to existing Schläge of the current operation and year. Assigning Datei starts the whole
' import: the setter picks the file, either directly or through a file dialog, and calls OnImport.
' OnImport then chooses LeaImport, FSImport or AltImport from IstLea and the file name. Each
' reader skips the header line, gathers objects in a Gemarkung cache, FSMap and SchlagListe, and
' saves them after the loop. IstLea and Jahr must therefore be set before Datei.
Imports System.IO
Imports Datenmodel.DatenMaster

Imports Datenmodel.Stammdaten
Imports Datenmodel.Stuff
Imports System.Collections.ObjectModel


Namespace Invekos
    Public Class POST_RLPcsv
        Inherits ViewModelMaster
        Implements IExtendedInvekosImort

        ''' <summary>
        ''' Schläge touched by LeaImport or AltImport, added only once each so every one is saved a
        ''' single time at the end; as a field it is not cleared between imports on the same
        ''' instance.
        ''' </summary>
        Public SchlagListe As List(Of Datenmodel.GrundDaten.Schlaege.Schlag) = New List(Of Datenmodel.GrundDaten.Schlaege.Schlag)
        ''' <summary>
        ''' Parcels keyed by the Guid from KeyFunktionen.ImportGuid, so repeated rows for the same
        ''' parcel reuse one object and their areas add up on it; it persists across imports like
        ''' SchlagListe.
        ''' </summary>
        Private FSMap As Dictionary(Of Guid, Datenmodel.GrundDaten.Flurstuecke.Flurstueck) = New Dictionary(Of Guid, Datenmodel.GrundDaten.Flurstuecke.Flurstueck)
        ''' <summary>
        ''' Read by the Datei setter and by OnImport, so it must be assigned before Datei.
        ''' </summary>
        Public IstLea As Boolean ' In dem fall Nutzungszeiträume Chache einlesen? Nein
        Private _Datei As String
        ''' <summary>
        ''' The assigned value is only used for its folder: setting "C:\x\antrag.xml" makes _Datei
        ''' "C:\x\Antragsflurstuecke.csv".
        ''' </summary>
        Public Property Datei As String Implements IExtendedInvekosImort.Datei
            Get
                Return _Datei
            End Get
            Set(value As String)
                _Datei = value
                Dim pfad As String = Path.GetDirectoryName(_Datei)
                _Datei = Path.Combine(pfad, "Antragsflurstuecke.csv")

                ' Outside LEA mode an existing Antragsflurstuecke.csv is imported without asking;
                ' in LEA mode the user is always asked for a file.
                If IO.File.Exists(_Datei) AndAlso IstLea = False Then
                    OnImport()
                Else

                    Dim ofd As New Windows.Forms.OpenFileDialog
                    With ofd
                        If IstLea Then
                            .Filter = "*.csv|*.csv"
                        Else
                            ' Each filter is a description|pattern pair; files picked via
                            ' FLURSTUECKE*.csv reach FSImport only if their name contains
                            ' "FLURSTUECKE_".
                            .Filter = "Flurstuecke.csv|FLURSTUECKE*.csv|Antragsflurstuecke.csv|Antragsflurstuecke.csv"
                        End If
                        .FilterIndex = 0
                        If .ShowDialog = Windows.Forms.DialogResult.OK Then
                            _Datei = .FileName
                            OnImport()
                        Else
                            ' On cancel _Datei keeps the derived path and no import runs.
                            Exit Property
                        End If
                    End With
                End If

            End Set
        End Property

        Public Property GeoDaten As List(Of Datenmodel.GrundDaten.GeoDaten.GeoData) Implements IExtendedInvekosImort.GeoDaten

        ''' <summary>
        ''' This importer never reports an abort.
        ''' </summary>
        Public ReadOnly Property Abgebrochen As Boolean Implements IExtendedInvekosImort.Abgebrochen
            Get
                Return False
            End Get
        End Property

        Public Property UnternehmensNummer As String Implements IExtendedInvekosImort.UnternehmensNummer

        Public Property Ueberspringen As Boolean Implements IExtendedInvekosImort.Ueberspringen

        Public Event Daten1Geladen() Implements IExtendedInvekosImort.Daten1Geladen
        Public Property Jahr As Integer Implements IExtendedInvekosImort.Jahr

        Public Property ImportSchlaege As New List(Of SchlagImport) Implements IExtendedInvekosImort.SchlagListe

        ''' <summary>
        ''' The substring test is case-sensitive, so only names holding "FLURSTUECKE_" in upper case
        ''' go to FSImport; all others, Antragsflurstuecke.csv included, go to AltImport.
        ''' </summary>
        Public Sub OnImport() Implements IExtendedInvekosImort.OnImport
            If IstLea = True Then
                LeaImport()
            Else
                If _Datei.Contains("FLURSTUECKE_") Then
                    FSImport()
                Else
                    AltImport()
                End If
            End If

        End Sub

        ''' <summary>
        ''' Creates Gemarkungen and Flurstücke only, without Schlag links. Quotes are stripped,
        ''' column 1 holds a four-part dash id, column 2 the Gemarkung name, 3 the parcel name, 6
        ''' the area in m². Example id "ab07-1234-5-67/2": gemnr 1234, Bundesland "07" (characters
        ''' 3–4 of the first part), "5" as the second key part, FlurstuecksNr "67", UnterNr "2".
        ''' </summary>
        Private Sub FSImport()
            Try
                Using SR As New IO.StreamReader(_Datei, System.Text.Encoding.UTF8)
                Dim lineN As String
                Dim lnum As Integer
                Dim SchlagAnzahl As Integer = DModell.Grunddaten.Betriebe.BetriebsListe.Count
                Dim gem As Datenmodel.GrundDaten.Gemarkungen.Gemarkung
                Dim Fs As Datenmodel.GrundDaten.Flurstuecke.Flurstueck
                Dim gemCache As New Dictionary(Of Integer, Datenmodel.GrundDaten.Gemarkungen.Gemarkung)

                Do
                    lnum += 1
                    lineN = SR.ReadLine
                    If lnum <> 1 AndAlso Not IsNothing(lineN) Then

                        Dim s = lineN.Replace("""", "").Split(";")
                        Dim fsid = s(1).Split("-")
                        ' Rows whose id does not split into exactly four parts are skipped without
                        ' notice.
                        If fsid.Length = 4 Then
                            Dim gemnr As Integer = fsid(1)
                            Dim gemId = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Gemarkung, gemnr).Value
                            gem = DModell.Grunddaten.Gemarkungen.GetElement(gemId)
                            ' A Gemarkung found in the model is used as is; otherwise gemCache
                            ' ensures one new object per number, so all rows of that Gemarkung
                            ' share it and only new ones are saved later.
                            If gem Is Nothing Then
                                If gemCache.ContainsKey(gemnr) = False Then
                                    gem = New Datenmodel.GrundDaten.Gemarkungen.Gemarkung(DModell.Grunddaten.Gemarkungen)
                                    gem.CreateNewId
                                    ' The Id replaces the one from CreateNewId with a Guid derived
                                    ' from the number, so the same Gemarkung always maps to the
                                    ' same key.
                                    gem.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Gemarkung, gemnr)
                                    gem.GemarkungsNr = gemnr
                                    gem.Name = s(2)
                                    gem.Bundesland = fsid(0).Substring(2, 2)
                                    gemCache(gemnr) = gem
                                Else
                                    gem = gemCache(gemnr)
                                End If

                            End If

                            Dim unter = fsid(2)

                            Dim fsflurst = fsid(3).Replace("""", "").Split("/")
                            ' The fourth id part must contain a slash; without one, fsflurst(1)
                            ' throws and the catch shows the error.
                            Dim fsid2 = KeyFunktionen.ImportGuid(gemnr, unter, fsflurst(0), fsflurst(1), KeyFunktionen.UUIDArt.Flurstueck)
                            Fs = DModell.Grunddaten.Flurstuecke.GetElement(fsid2)
                            ' Parcels already in the model or already created in this run are left
                            ' unchanged.
                            If Fs Is Nothing Then
                                If FSMap.ContainsKey(fsid2) = False Then

                                    Fs = New Datenmodel.GrundDaten.Flurstuecke.Flurstueck(DModell.Grunddaten.Flurstuecke)
                                    Fs.CreateNewId
                                    Fs.Name = s(3)
                                    ' Square metres to hectares: 12500 gives 1.25.
                                    Fs.KatasterFlaeche = CDbl(s(6)) / 10000
                                    Fs.FlurstuecksNr = fsflurst(0)
                                    Fs.UnterNr = fsflurst(1)

                                    Fs.Gemarkung = gem

                                    Fs.Id = fsid2
                                    FSMap(fsid2) = Fs
                                End If

                            End If
                        End If

                    End If
                Loop Until IsNothing(lineN)
                ' All save queries are collected and run in a single DModell.Query call, with
                ' Gemarkungen listed before Flurstücke; an exception anywhere earlier means
                ' nothing from the file is saved.
                Dim Querys As New List(Of Datenmodel.Datenbank.Query)
                For Each ge In gemCache.Values
                    Querys.AddRange(ge.Speichern(False, True))

                Next

                For Each FS In FSMap.Values
                    Querys.AddRange(FS.Speichern(False, True))
                Next


                DModell.Query(Querys, False, False)

                End Using
            Catch ex As Exception
                ' Shows the full exception text to the user instead of passing it on.
                MsgBox(ex.ToString)
            End Try


        End Sub

        ''' <summary>
        ''' Parser states for LeaImport: which kind of row section is currently being read.
        ''' </summary>
        Public Enum SuchModi
            Schlag
            FlurSt
            Weiter
        End Enum

        ''' <summary>
        ''' Reads a sectioned file: a row whose first cell is "Schlagnummer" starts Schlag rows,
        ''' "Flurstücksnummer" starts parcel rows, and a blank first cell ends the section. Parcel
        ''' rows are linked to the Schlag last looked up. There is no Try here, so errors reach the
        ''' caller.
        ''' </summary>
        Private Sub LeaImport()
            Using SR As New IO.StreamReader(_Datei, System.Text.Encoding.UTF8)
            Dim lineN As String
            Dim lnum As Integer
            Dim SchlagAnzahl As Integer = DModell.Grunddaten.Betriebe.BetriebsListe.Count
            Dim gem As Datenmodel.GrundDaten.Gemarkungen.Gemarkung
            Dim Fs As Datenmodel.GrundDaten.Flurstuecke.Flurstueck
            Dim sch As Datenmodel.GrundDaten.Schlaege.Schlag
            Dim ColModell As Boolean
            Dim Modus As SuchModi = SuchModi.Weiter
            Dim Schlagzeile = "Schlagnummer"
            Dim FSZeile = "Flurstücksnummer"
            Dim gemCache As New Dictionary(Of Integer, Datenmodel.GrundDaten.Gemarkungen.Gemarkung)
            Do
                lnum += 1
                lineN = SR.ReadLine
                If lnum <> 1 AndAlso Not IsNothing(lineN) Then

                    ' Unlike FSImport, quotes are not stripped here.
                    Dim s = lineN.Split(";")
                    If s(0) = Schlagzeile Then
                        Modus = SuchModi.Schlag
                    ElseIf s(0) = FSZeile Then
                        Modus = SuchModi.FlurSt
                    ElseIf String.IsNullOrWhiteSpace(s(0)) Then
                        Modus = SuchModi.Weiter
                    Else
                        If Modus = SuchModi.Schlag Then
                            ' Takes the first Schlag of the current operation whose number equals
                            ' the cell and whose Erntejahr equals Jahr; Nothing when none matches,
                            ' and then the following parcel rows get no link.
                            sch = (From S1 In DModell.Grunddaten.Schlaege.SchlagListe.Values Where S1.Betrieb Is DModell.AktuellerBetrieb AndAlso S1.SchlagNr = CInt(s(0)) AndAlso S1.Erntejahr = Jahr).FirstOrDefault
                        ElseIf Modus = SuchModi.FlurSt Then
                            Dim fsid = s(0).Split("-")
                            ' The id has three dash parts. Example "ab071234-3-45/0": gemnr 1234
                            ' (characters from index 4), Bundesland "07", flur 3, FlurstuecksNr
                            ' "45", and UnterNr stays unset because it is 0.
                            If fsid.Length = 3 Then
                                Dim gemnr As Integer = fsid(0).Substring(4)
                                ' Here the cache also holds Gemarkungen found in the model, so
                                ' these are saved again at the end along with new ones.
                                If gemCache.ContainsKey(gemnr) = False Then
                                    gem = DModell.Grunddaten.Gemarkungen.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Gemarkung, gemnr).Value)
                                    If gem Is Nothing Then
                                        gem = New Datenmodel.GrundDaten.Gemarkungen.Gemarkung(DModell.Grunddaten.Gemarkungen)
                                        gem.CreateNewId()
                                        gem.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Gemarkung, gemnr)
                                        gem.Name = "Gemarkung " & gemnr
                                        gem.GemarkungsNr = gemnr
                                        gem.Bundesland = fsid(0).Substring(2, 2)

                                    End If
                                    gemCache(gemnr) = gem
                                Else
                                    gem = gemCache(gemnr)
                                End If

                                Dim flur As Integer = fsid(1)
                                Dim fsflurst = fsid(2).Split("/")
                                Dim FsGuid As Guid = KeyFunktionen.ImportGuid(gemnr, flur, fsflurst(0), fsflurst(1), KeyFunktionen.UUIDArt.Flurstueck)
                                ' Only FSMap is checked, not the model; the parcel is built once
                                ' per run under its derived Id.
                                If FSMap.ContainsKey(FsGuid) = True Then
                                    Fs = FSMap.Item(FsGuid)
                                Else
                                    Fs = New Datenmodel.GrundDaten.Flurstuecke.Flurstueck(DModell.Grunddaten.Flurstuecke)
                                    Fs.CreateNewId()
                                    Fs.Id = FsGuid

                                    Fs.Gemarkung = gem
                                    Fs.Name = s(3)

                                    ' A Flur of 0 and an Unternummer of 0 leave those fields
                                    ' unset.
                                    If flur > 0 Then
                                        Fs.FlurNr = flur
                                    End If

                                    Fs.FlurstuecksNr = fsflurst(0)
                                    If CInt(fsflurst(1)) > 0 Then
                                        Fs.UnterNr = fsflurst(1)
                                    End If
                                    ' Columns 4 and 5 are cadastral and gross area in m²,
                                    ' converted to hectares.
                                    Fs.KatasterFlaeche = CDbl(s(4)) / 10000
                                    Fs.BruttoFlaeche = CDbl(s(5)) / 10000
                                    ' Column 11 equal to "Eigentum" selects the owner keyed by
                                    ' value 2; any other text selects value 1.
                                    If s(11) = "Eigentum" Then
                                        Fs.Eigentuemer = DModell.Grunddaten.Eigentuemer.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Eigner, 2).Value)
                                    Else
                                        Fs.Eigentuemer = DModell.Grunddaten.Eigentuemer.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Eigner, 1).Value)
                                    End If


                                    FSMap(FsGuid) = Fs
                                End If
                                ' Every parcel row under a found Schlag adds a new allocation with
                                ' column 6 as area in hectares. A parcel listed under several
                                ' Schläge therefore accumulates its NutzFlaeche across them.
                                If sch IsNot Nothing Then

                                    Dim schlagflurst As New Datenmodel.GrundDaten.SchlagFlurstueckeZuOrdnungen.SchlagFlurstueckZuordnung(DModell.Grunddaten.SchlagFlurstueckZuordnung)
                                    schlagflurst.CreateNewId()
                                    schlagflurst.Flaeche = CDbl(s(6)) / 10000
                                    Fs.NutzFlaeche += schlagflurst.Flaeche
                                    schlagflurst.Flurstueck = Fs
                                    schlagflurst.Schlag = sch
                                    ' The allocation collection is created on first use.
                                    If sch.FlurstueckZuordnungen Is Nothing Then
                                        sch.FlurstueckZuordnungen = New ObservableCollection(Of Datenmodel.GrundDaten.SchlagFlurstueckeZuOrdnungen.SchlagFlurstueckZuordnung)
                                    End If
                                    sch.FlurstueckZuordnungen.Add(schlagflurst)

                                    If Not SchlagListe.Contains(sch) Then
                                        SchlagListe.Add(sch)
                                    End If
                                End If

                            End If

                        Else

                        End If

                    End If
                End If
            Loop Until IsNothing(lineN)
            ' One batch: Gemarkungen, then Flurstücke, then Schläge.
            Dim Querys As New List(Of Datenmodel.Datenbank.Query)
            For Each ge In gemCache.Values
                Querys.AddRange(ge.Speichern(False, True))

            Next
            For Each FS In FSMap.Values
                Querys.AddRange(FS.Speichern(False, True))
            Next
            For Each Sc In SchlagListe
                Querys.AddRange(Sc.Speichern(False, True))
            Next

            DModell.Query(Querys, False, False)
            End Using

        End Sub

        ''' <summary>
        ''' Reads flat rows that each carry a Schlag and a parcel, decoded as UTF-7. Column 0 is the
        ''' Schlag number; 1–2 are Gemarkung name and number; 3–6 are parcel name, Flur, number and
        ''' Unternummer; 7 is area in m²; 8 is a code; 9 is used area; 11 is erosion; 12–13 are J
        ''' flags; 14 is FLIK.
        ''' </summary>
        Private Sub AltImport()
            Try
                Using SR As New IO.StreamReader(_Datei, System.Text.Encoding.UTF7)
                Dim lineN As String
                Dim lnum As Integer
                Dim SchlagAnzahl As Integer = DModell.Grunddaten.Betriebe.BetriebsListe.Count
                Dim gem As Datenmodel.GrundDaten.Gemarkungen.Gemarkung
                Dim Fs As Datenmodel.GrundDaten.Flurstuecke.Flurstueck
                Dim sch As Datenmodel.GrundDaten.Schlaege.Schlag

                Do
                    lnum += 1
                    lineN = SR.ReadLine
                    If lnum <> 1 AndAlso Not IsNothing(lineN) Then

                        Dim s = lineN.Split(";")
                        ' Rows with eight or fewer columns, or code "023" in column 8, are
                        ' skipped; OrElse keeps s(8) from being read on short rows.
                        If s.Length <= 8 OrElse s(8) = "023" Then
                            Continue Do
                        End If

                        If s.Length > 0 Then


                            ' A missing Gemarkung is saved at once, with Bundesland fixed to RLP,
                            ' so a later failure does not undo it.
                            gem = DModell.Grunddaten.Gemarkungen.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Gemarkung, s(2)).Value)
                            If gem Is Nothing Then
                                gem = New Datenmodel.GrundDaten.Gemarkungen.Gemarkung(DModell.Grunddaten.Gemarkungen)

                                gem.Bundesland = OGRreader.Länder.RLP
                                gem.Name = s(1)
                                gem.GemarkungsNr = s(2)
                                gem.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Gemarkung, s(2))
                                gem.Speichern(True)

                            End If

                            Dim FSId As Guid = KeyFunktionen.ImportGuid(s(2), s(4).Trim, s(5), s(6), KeyFunktionen.UUIDArt.Flurstueck)
                            Fs = DModell.Grunddaten.Flurstuecke.GetElement(FSId)
                            ' Parcels from the model are also put in FSMap so they are saved at
                            ' the end with their added NutzFlaeche.
                            If Fs IsNot Nothing Then
                                If Not FSMap.ContainsKey(Fs.Id) Then
                                    FSMap.Add(Fs.Id, Fs)
                                End If

                            End If

                            ' Order of lookup: model first, then FSMap, else a new parcel with the
                            ' derived Id.
                            If Fs Is Nothing AndAlso FSMap.ContainsKey(FSId) Then
                                Fs = FSMap(FSId)
                            Else
                                If Fs Is Nothing Then
                                    Fs = New Datenmodel.GrundDaten.Flurstuecke.Flurstueck(DModell.Grunddaten.Flurstuecke)
                                    Fs.Id = FSId
                                    Fs.Name = s(3)
                                    Fs.Gemarkung = gem
                                    ' Flur and Unternummer are only set when numeric and above
                                    ' zero.
                                    If IsNumeric(s(4)) AndAlso CDbl(s(4)) > 0 Then
                                        Fs.FlurNr = s(4)
                                    End If
                                    Fs.FlurstuecksNr = s(5)

                                    If IsNumeric(s(6)) AndAlso CDbl(s(6)) > 0 Then
                                        Fs.UnterNr = s(6)
                                    End If
                                    ' Gross area starts equal to the cadastral area in hectares.
                                    Fs.KatasterFlaeche = s(7) / 10000
                                    Fs.BruttoFlaeche = Fs.KatasterFlaeche
                                    FSMap.Add(FSId, Fs)
                                End If

                            End If

                            sch = (From S1 In DModell.Grunddaten.Schlaege.SchlagListe.Values Where S1.Betrieb Is DModell.AktuellerBetrieb AndAlso S1.SchlagNr = CInt(s(0)) AndAlso S1.Erntejahr = Jahr).FirstOrDefault
                            If sch IsNot Nothing Then
                                ' The flags are only ever set to True, never cleared by a later
                                ' row.
                                If s(12) = "J" Then
                                    sch.Nitratgebiet = True
                                End If
                                If s(13) = "J" Then
                                    sch.Phosphatgebiet = True
                                End If
                                sch.FLIK = s(14)
                                If sch.FlurstueckZuordnungen Is Nothing Then
                                    sch.FlurstueckZuordnungen = New System.Collections.ObjectModel.ObservableCollection(Of Datenmodel.GrundDaten.SchlagFlurstueckeZuOrdnungen.SchlagFlurstueckZuordnung)
                                End If

                                ' Dots become commas before CDbl, so under a comma-decimal culture
                                ' "2500.5" reads as 2500,5 m², giving 0.25005 ha.
                                Dim Fläche As Double = CDbl(s(9).Replace(".", ",")) / 10000
                                Fs.NutzFlaeche += Fläche
                                Dim erosion = s(11)
                                ' "ccW1" maps to erosion entry 1, "ccW2" to 2, and anything else,
                                ' blank included, to 0.
                                If erosion.Trim = "ccW1" Then
                                    sch.WasserErosion = DModell.Stammdaten.WasserErosion.GetElement(1)
                                ElseIf erosion.Trim = "ccW2" Then
                                    sch.WasserErosion = DModell.Stammdaten.WasserErosion.GetElement(2)
                                Else
                                    sch.WasserErosion = DModell.Stammdaten.WasserErosion.GetElement(0)
                                End If
                                Dim SchlagFs As New Datenmodel.GrundDaten.SchlagFlurstueckeZuOrdnungen.SchlagFlurstueckZuordnung(DModell.Grunddaten.SchlagFlurstueckZuordnung)
                                SchlagFs.Schlag = sch
                                SchlagFs.Flurstueck = Fs
                                SchlagFs.Flaeche = Fläche
                                sch.FlurstueckZuordnungen.Add(SchlagFs)
                                If Not SchlagListe.Contains(sch) Then
                                    SchlagListe.Add(sch)
                                End If
                            End If


                        End If

                    End If
                Loop Until IsNothing(lineN)

                ' Each object is saved on its own with Speichern(True, True) rather than batched;
                ' on an exception inside the loop nothing here runs.
                For Each FS In FSMap.Values
                    FS.Speichern(True, True)
                Next
                For Each Sch In SchlagListe
                    Sch.Speichern(True, True)
                Next

                End Using
            Catch ex As Exception
                ' Errors go to the application's error window with a context label.
                Datenmodel.Print.FehlerWindow(ex, "ImExport -> POST_RLP -> OnImport", 170, False)
            End Try


        End Sub

        ''' <summary>
        ''' Nothing to store for this format.
        ''' </summary>
        Public Sub SkizzenZuordnungSpeichern() Implements IExtendedInvekosImort.SkizzenZuordnungSpeichern

        End Sub

        ''' <summary>
        ''' Holds no resources needing release on close.
        ''' </summary>
        Public Sub OnClose() Implements IExtendedInvekosImort.OnClose

        End Sub

        ''' <summary>
        ''' Returns Schlagdaten.shp from the CSV's folder if present, otherwise asks the user;
        ''' Nothing on cancel.
        ''' </summary>
        Public Function SHPname() As String Implements IExtendedInvekosImort.SHPname
            Dim pfad As String = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(_Datei))
            Dim shape = Path.Combine(pfad, "Schlagdaten.shp")

            If IO.File.Exists(shape) Then

                Return shape

            Else
                Dim ofd As New Windows.Forms.OpenFileDialog
                With ofd
                    .Filter = "SHP-Dateien *.shp|*.shp"
                    .FilterIndex = 0
                    If .ShowDialog = Windows.Forms.DialogResult.OK Then
                        Return .FileName
                    Else
                        Return Nothing
                    End If
                End With
            End If
        End Function

        ''' <summary>
        ''' This importer never shows an extra form.
        ''' </summary>
        Public Function ShowForm() As Boolean Implements IExtendedInvekosImort.ShowForm
            Return False
        End Function



        Public Sub New()
        End Sub


    End Class


End Namespace
