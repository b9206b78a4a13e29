' Imports soil-sample lab results from JSON files and turns them into soil samples, Nmin bookings,
' fertiliser-demand records and communication-log entries. CSV files are handed to a separate
' reader instead. Control runs from ProbeOeffnen or a caller through ReadProbe, which picks
' BodenProbeAuswerten or RueckstandProbeAuswerten by the JSON shape, and both feed LogEintragen.
' Every record's save queries collect in the shared querys list, and nothing reaches the database
' until Speichern sends them as one batch. FilePath and FileList must be filled before reading,
' because a record is only queued when its matching PDF is listed and exists on disk.
Imports System.IO
Imports Datenmodel
Imports Datenmodel.Buchen
Imports Datenmodel.Datenbank
Imports Datenmodel.GrundDaten.BodenProben
Imports Datenmodel.GrundDaten.BodenuntersuchungsZuordnungen
Imports Datenmodel.GrundDaten.Saetze
Imports Datenmodel.GrundDaten.Schlaege
Imports Datenmodel.Stammdaten.BodenProbeFarben
Imports Datenmodel.Stammdaten.DokumentTypen
Imports ErgebnisRueckstand = ImExport.Valnonia.Ergebnis.Rueckstand.ErgebnisRueckstand
Imports Newtonsoft.Json

Namespace Valnonia.Ergebnis
    ''' <summary>
    ''' Holds the pending queries across several ReadProbe calls, so many result files can be read
    ''' and then written in one Speichern call.
    ''' </summary>
    Public Class BOLAPeinlesen
        Inherits ViewModelMaster

        Public Event NminOhneSchlag(ByVal Datum As Date, ByVal SBuchung As Sammelbuchung)
        ''' <summary>
        ''' Holds bare file names, not paths, which the PDF lookups match by prefix and suffix. If
        ''' no matching PDF is listed, the sample and Nmin parts are dropped and only the JSON name
        ''' is returned.
        ''' </summary>
        Friend FileList As New List(Of String)
        ''' <summary>
        ''' Folder that is joined with the names from FileList and with the derived PDF name to
        ''' check that the file really exists.
        ''' </summary>
        Friend FilePath As String
        ''' <summary>
        ''' Pending save queries. BodenProbeAuswerten notes the count at its start so it can cut off
        ''' its own additions after an exception.
        ''' </summary>
        Private querys As New List(Of Query)
        ''' <summary>
        ''' JSON files go through ReadProbe and every other pick goes to BodenProbenErkennen. The
        ''' returned file list is discarded here, and the queued queries still need Speichern.
        ''' </summary>
        Public Sub ProbeOeffnen()
            Dim dialog As New System.Windows.Forms.OpenFileDialog
            dialog.Filter = "Probe|*.json;*.csv"
            If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                If dialog.FileName.EndsWith(".json", StringComparison.OrdinalIgnoreCase) Then
                    ReadProbe(dialog.FileName)
                Else
                    Dim b As New Bodenproben.BodenProbenErkennen
                    b.DateiLesen(dialog.FileName, "Valnonia")
                End If
            End If
        End Sub

        Friend Sub Speichern()
            ' Skips the database call when no query was queued.
            If querys.Count > 0 Then
                DModell.Query(querys, False, False)
            End If
        End Sub
        ''' <summary>Returns the names of the files handled (see BodenProbeAuswerten), or Nothing.</summary>
        Public Function ReadProbe(ByVal Pfad As String) As List(Of String)
            ' Reads as Latin-1, where every byte maps to one character, so umlauts written in that
            ' encoding arrive intact.
            Dim e As System.Text.Encoding = System.Text.Encoding.GetEncoding("ISO-8859-1")
            Dim s As String
            Using f As New IO.StreamReader(Pfad, e)
                s = f.ReadToEnd
            End Using
            ' The bare file name is both the first return entry and the base for matching PDFs.
            Dim datei = Path.GetFileName(Pfad)
            ' First tries the soil-result shape. If the text has no Kopf, or does not deserialize,
            ' it tries the residue shape, which needs a Betrieb. Nothing is returned when neither
            ' fits.
            Dim erg = JsonConvert.DeserializeObject(Of Ergbenis)(s)
            If erg?.Kopf Is Nothing Then
                Dim erg2 = JsonConvert.DeserializeObject(Of ErgebnisRueckstand)(s)
                If erg2?.Betrieb IsNot Nothing Then Return RueckstandProbeAuswerten(erg2, datei)
            Else
                If erg.Kopf IsNot Nothing Then Return BodenProbeAuswerten(erg, datei)

            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Returns the names of the files that were handled, or Nothing on any exception. Queries
        ''' added before the exception are taken out of querys again.
        ''' </summary>
        Public Function BodenProbeAuswerten(ByVal Erg As Ergbenis, ByVal Datei As String) As List(Of String)
            Dim Nmin As NminDetail = Nothing
            Dim De As Sammelbuchung = Nothing
            Dim Pro As BUWert = Nothing
            Dim slg As Schlag = Nothing
            Dim jahr As Integer
            Dim satz As Satz = Nothing
            Dim neu As Boolean
            Dim d As Date
            Dim NFile As String = ""
            Dim PFile As String = ""
            ' Part before the first dot, e.g. "A123.json" gives "A123". That is the prefix for
            ' both "A123_PK….pdf" and the Nmin PDF.
            Dim Name = Datei.Split(".")(0)
            Dim Dateien As New List(Of String)
            ' Queue length before this call, used by the Catch block to remove only the queries
            ' added here.
            Dim Anzahl = querys.Count
            Try
                '' Schläg suchen
                If Not String.IsNullOrWhiteSpace(Erg.Kopf.QSNr) Then
                    Dim qsnr = CInt(Erg.Kopf.QSNr)
                    satz = DModell.Grunddaten.SatzDaten.SatzListe.Values.Where(Function(Sa) Sa.QSNummer = qsnr).FirstOrDefault
                    If satz Is Nothing Then
                        slg = DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(Sl) Sl.QSNummer = qsnr).FirstOrDefault
                    Else
                        slg = satz.Schlag
                    End If
                End If
                If slg Is Nothing Then
                    ' Fallback parses the order number, e.g. "20240315-12-3-A" gives year 2024,
                    ' SchlagNr 12, NutzNummer 3 and Satz name "A". Only displayed fields of that
                    ' harvest year are searched. A first part that is not eight characters leaves
                    ' jahr at 0.
                    Dim werte = Erg.Kopf.AuftragsNr.Split("-")
                    If werte(0).Length = 8 Then
                        jahr = CInt(werte(0).Substring(0, 4))

                    End If
                    If werte.Length > 2 Then
                        slg = DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(Sl) Sl.Anzeigen AndAlso Sl.SchlagNr = CDbl(werte(1)) AndAlso Sl.NutzNummer = CDbl(werte(2)) AndAlso Sl.Erntejahr = jahr).FirstOrDefault
                    End If
                    If slg IsNot Nothing Then
                        ' A Satz is taken from the fourth part only when the QS lookup found none,
                        ' and only among the displayed Sätze of the found Schlag.
                        If satz Is Nothing AndAlso werte.Length = 4 Then
                            If slg.SatzListe IsNot Nothing Then
                                satz = slg.SatzListe.Where(Function(Sa) Sa.Anzeigen AndAlso Sa.Name = werte(3)).FirstOrDefault
                            End If

                        End If

                    End If
                End If
                If Erg.Nmin IsNot Nothing Then
                    ' Builds a new booked Nmin booking with one detail, in memory only. It is
                    ' queued later only when the PDF exists, a Schlag is known and no booking
                    ' already refers to the same PDF.
                    De = New Sammelbuchung(DModell.Buchungen.Sammelbuchungen)
                    De.Bereich = BuchungsBereich.NminWert
                    De.Status = BuchungsStatus.Gebucht
                    De.CreateNewId()
                    Nmin = New NminDetail(Buchen.NminDetails.Instance(Nothing))
                    Nmin.NminHerkunft = DModell.Stammdaten.NminHerkunft.GetElement(1)
                    Nmin.Sammelbuchung = De
                    Nmin.CreateNewId()
                    ' Sampling date is preferred and the analysis date is the fallback. jahr is
                    ' overwritten here, after the field lookup has already used it.
                    If Not String.IsNullOrWhiteSpace(Erg.Nmin.ProbeDatum) Then
                        d = CDate(Erg.Nmin.ProbeDatum)
                    ElseIf Not String.IsNullOrWhiteSpace(Erg.Nmin.AnalyseDatumNmin) Then
                        d = CDate(Erg.Nmin.AnalyseDatumNmin)
                    End If
                    jahr = d.Year
                    De.Details.Add(Nmin)
                End If
                ' An existing sample with the same date and analysis number is reused, with neu
                ' left False, so a re-import updates it instead of creating a second one.
                If Erg.PK IsNot Nothing Then
                    Dim PD = CDate(Erg.PK.ProbeDatum)
                    jahr = PD.Year
                    Pro = DModell.Grunddaten.BodenProben.BodenProbenListe.Values.Where(Function(B) B.Datum = PD AndAlso B.ProbenNr = Erg.PK.AnalyseNrPK).FirstOrDefault
                    If Pro Is Nothing Then
                        neu = True
                        Pro = New BUWert(DModell.Grunddaten.BodenProben)
                        Pro.CreateNewId()
                    End If
                    Pro.Datum = PD
                    ' Acute accents become the master data's backtick. It is kept only for "l`S"
                    ' and removed from every other soil type.
                    Dim ba = Erg.PK.Bodenart030cm.Replace("´", "`")
                    If ba <> "l`S" Then ba = ba.Replace("`", "")
                    Pro.Bodenart = DModell.Stammdaten.Bodenart.GetElement(ba)
                    Pro.ProbenNr = Erg.PK.AnalyseNrPK
                    If slg Is Nothing Then
                        Pro.Name = "Probe " & Erg.PK.AnalyseNrPK
                    Else
                        Pro.Name = "BU " & slg.Name
                    End If

                    ' Only the first Boden entry is taken.
                    If Erg.PK.Boden IsNot Nothing AndAlso Erg.PK.Boden.Count > 0 Then
                        Dim ans = Erg.PK.Boden(0)
                        Pro.pHWert = ans.PHWert
                        Pro.CaKlasse = DModell.Stammdaten.CaKlasse.GetElement(ans.PHKlasse)
                        Pro.P2O5Gehalt = ans.PWert
                        Pro.PKlasse = DModell.Stammdaten.PKlasse.GetElement(ans.PKlasse)
                        Pro.K2OGehalt = ans.KWert
                        Pro.KKlasse = DModell.Stammdaten.KKlasse.GetElement(ans.KKlasse)
                        Pro.MgGehalt = ans.MGWert
                        Pro.MgKlasse = DModell.Stammdaten.MgKlasse.GetElement(ans.MGKlasse)
                    End If

                End If
                ' Nmin depths combine in check order. With 0–15=20 and 15–30=15, N0030 is 35 at
                ' depth 30. A 0–30 value replaces that sum. A 0–60 value of 51 splits into
                ' Math.Round(25.5)=26 for N0030 and 25 for N3060. Tiefe ends at the last present
                ' value checked, so 0–60 wins over 60–90.
                For Each el In Erg.Elemente
                    Select Case el.Element
                        Case "Nmin"
                            If Nmin IsNot Nothing Then
                                If el.Val015cm IsNot Nothing Then
                                    Nmin.N0030 = CInt(el.Val015cm)
                                    Nmin.Tiefe = 15
                                End If
                                If el.Val1530cm IsNot Nothing Then
                                    Nmin.N0030 = CInt(Nmin.N0030 + el.Val1530cm)
                                    Nmin.Tiefe = 30
                                End If
                                If el.Val030cm IsNot Nothing Then
                                    Nmin.N0030 = CInt(el.Val030cm)
                                    Nmin.Tiefe = 30
                                End If

                                If el.Val3060cm IsNot Nothing Then
                                    Nmin.N3060 = CInt(el.Val3060cm)
                                    Nmin.Tiefe = 60
                                End If
                                If el.Val6090cm IsNot Nothing Then
                                    Nmin.N6090 = CInt(el.Val6090cm)
                                    Nmin.Tiefe = 90
                                End If
                                If el.Val060cm IsNot Nothing Then
                                    Nmin.N0030 = Math.Round(el.Val060cm.Value / 2, 0)
                                    Nmin.N3060 = CInt(el.Val060cm - Nmin.N0030)
                                    Nmin.Tiefe = 60
                                End If


                            End If
                        ' NH4 values are deliberately ignored. Names not listed fall through
                        ' without effect too.
                        Case "NH4"
                        Case "Humus"
                            If Pro IsNot Nothing Then
                                If el.Val030cm IsNot Nothing Then
                                    Pro.Humus = el.Val030cm
                                End If
                            End If
                    End Select

                Next
                If Pro IsNot Nothing Then


                    ' The match is case-sensitive. Without the PDF, Pro becomes Nothing, so
                    ' nothing of the sample is queued. Property changes already made to a reused
                    ' sample stay in memory.
                    PFile = FileList.Where(Function(Fi) Fi.StartsWith(Name & "_PK") AndAlso Fi.EndsWith(".pdf")).FirstOrDefault
                    If Not String.IsNullOrWhiteSpace(PFile) AndAlso File.Exists(Path.Combine(FilePath, PFile)) Then
                        If Not String.IsNullOrWhiteSpace(PFile) Then
                            LogEintragen(slg, satz, Erg.PK.ProbeDatum, PFile, DModell.Stammdaten.DokumentTyp.GetElement(33))

                            ' The log entry is queued before the sample's own save queries.
                            querys.AddRange(Pro.Speichern(False, True, Nothing))

                            ' Only a new sample on a known field gets an allocation. Older
                            ' allocations whose sample is more than 50 months old are marked
                            ' deleted first, e.g. a sample from January 2020 counts 51 month
                            ' boundaries by April 2024.
                            If neu AndAlso slg IsNot Nothing Then
                                For Each alt In slg.BodenUntersuchungsZuordnungen
                                    If DateDiff(DateInterval.Month, alt.Probe.Datum, Now) > 50 Then
                                        alt.geloescht = True
                                        querys.AddRange(alt.Speichern(False, True, Nothing))
                                    End If
                                Next

                                ' The new sample is tied to the field with full weight 1.
                                Dim BuZ As New BUZuodnung(DModell.Grunddaten.ProbenZuodrnung)
                                BuZ.Probe = Pro
                                BuZ.Schlag = slg
                                BuZ.Gewichtung = 1

                                querys.AddRange(BuZ.Speichern(False, True, Nothing))
                            End If

                        Else
                            Return Nothing
                        End If
                    Else
                        Pro = Nothing
                    End If
                End If
                If Nmin IsNot Nothing Then
                    ' PDF names containing "_PK" are skipped here. The PDF for the soil sample
                    ' must start with the base name followed by "_PK".
                    NFile = FileList.Where(Function(Fi) Fi.StartsWith(Name) AndAlso Fi.EndsWith(".pdf") AndAlso Not Fi.Contains("_PK")).FirstOrDefault

                    ' The file name is stored even when empty, because later imports compare
                    ' against it to detect duplicates.
                    Nmin.FileName = NFile
                    ' Without the PDF on disk, Nmin becomes Nothing and no booking, demand or Nmin
                    ' file name is queued or returned.
                    If Not String.IsNullOrWhiteSpace(NFile) AndAlso File.Exists(Path.Combine(FilePath, NFile)) Then


                        If Not String.IsNullOrWhiteSpace(NFile) Then
                            Dim dt = DModell.Stammdaten.DokumentTyp.GetElement(31)
                            Dim IsDa = False
                            ' The booking allocation and the demand records need a Schlag. Without
                            ' one, only the log entry below is queued.
                            If slg IsNot Nothing Then
                                If De IsNot Nothing Then
                                    Dim zu As New BuchungsZuordnung(DModell.Buchungen.BuchungsZuordnungen)
                                    zu.Sammelbuchung = De
                                    zu.Schlag = slg
                                    zu.Satz = satz
                                    zu.Datum = d
                                    zu.CreateNewId()
                                    De.Zuordnungen.Add(zu)
                                    ' Any non-deleted Nmin detail with the same PDF name, in a
                                    ' live Nmin booking on this field, counts as already imported.
                                    ' The new allocation is still added to De in memory.
                                    Dim zus = DModell.Buchungen.BuchungsZuordnungen.BuchungsZuordnungsListe.Values.Where(Function(zo) Not zo.geloescht AndAlso zo.Schlag Is slg AndAlso zo.Sammelbuchung.Bereich = BuchungsBereich.NminWert AndAlso Not zo.Sammelbuchung.geloescht).ToList
                                    For Each Zuo In zus
                                        For Each det In Zuo.Sammelbuchung.Details
                                            Dim di = TryCast(det, NminDetail)
                                            If di IsNot Nothing AndAlso Not di.geloescht AndAlso di.FileName = NFile Then IsDa = True
                                        Next
                                    Next
                                    If Not IsDa Then
                                        querys.AddRange(De.Speichern(False, True, Nothing))
                                    End If

                                End If
                                If Erg.Nmin?.Kulturen IsNot Nothing Then
                                    For Each kult In Erg.Nmin.Kulturen
                                        ' A status containing "vor", case-insensitive, switches
                                        ' the logged document type even when the crop then does
                                        ' not match.
                                        If kult.Status.ToLower.Contains("vor") Then
                                            dt = DModell.Stammdaten.DokumentTyp.GetElement(32)
                                            Dim stimmt As Boolean = False
                                            ' The crop matches against the Satz's crop first and
                                            ' then the field's main crop. A single listed crop is
                                            ' always accepted.
                                            If Not IsNothing(satz) AndAlso satz?.Kultur.ValnoniaKultur?.Name = kult.Kultur Then
                                                stimmt = True
                                            ElseIf slg.Hauptkultur.ValnoniaKultur?.Name = kult.Kultur Then
                                                stimmt = True
                                            End If
                                            If Erg.Nmin.Kulturen.Count = 1 Then stimmt = True
                                            If stimmt Then
                                                ' A demand record is made only for a positive
                                                ' requirement. Reduzierung is 80 in a nitrate area
                                                ' and 100 otherwise. Its date comes from the
                                                ' analysis date, and an empty one makes CDate throw
                                                ' into the Catch.
                                                If kult.NDuengebedarf > 0 Then
                                                    Dim db As New Datenmodel.GrundDaten.DungBedarfswerte.DuengeBedarf(DModell.Grunddaten.DuengeBedarfsWerte)
                                                    db.CreateNewId()
                                                    db.Satz = satz
                                                    db.Schlag = slg
                                                    db.NBedarf100 = kult.NDuengebedarf
                                                    db.Reduzierung = If(slg.Nitratgebiet, 80, 100)
                                                    db.Datum = CDate(Erg.Nmin.AnalyseDatumNmin)
                                                    db.Nmin = Nmin.NminWert
                                                    db.PdfN = NFile
                                                    db.DuengeModell = DModell.Stammdaten.DuengeModell.GetElement(107)
                                                    querys.AddRange(db.Speichern(False, True, Nothing))
                                                End If
                                            End If
                                        End If

                                    Next

                                End If
                            End If

                            ' The log uses the analysis date, not the sampling date chosen above.
                            LogEintragen(slg, satz, Erg.Nmin.AnalyseDatumNmin, NFile, dt)


                        Else
                            Return Nothing
                        End If
                    Else
                        Nmin = Nothing
                    End If
                End If
                ' Returns the JSON name plus only the PDFs whose records were actually queued.
                Dateien.Add(Datei)
                If Pro IsNot Nothing Then Dateien.Add(PFile)
                If Nmin IsNot Nothing Then Dateien.Add(NFile)
                Return Dateien
            Catch ex As Exception
                ' Only the queued queries are removed. In-memory changes made before the
                ' exception, such as deleted flags or sample values, remain.
                querys.RemoveRange(Anzahl, querys.Count - Anzahl)
            End Try

            Return Nothing
        End Function
        ''' <summary>
        ''' Handles residue results. The PDF must share the JSON's base name and exist in FilePath,
        ''' and a QS number is required. Only a log entry is queued. No Catch here, so a non-numeric
        ''' QS number or a bad date propagates to the caller.
        ''' </summary>
        Public Function RueckstandProbeAuswerten(ByVal erg As Global.ImExport.Valnonia.Ergebnis.Rueckstand.ErgebnisRueckstand, ByVal Datei As String) As List(Of String)
            Dim Slg As Schlag = Nothing
            Dim Satz As Datenmodel.GrundDaten.Saetze.Satz = Nothing
            Dim PDF = Path.ChangeExtension(Datei, ".pdf")
            Dim Datum = erg.Probenahme.Datum
            If File.Exists(Path.Combine(FilePath, PDF)) Then
                If Not String.IsNullOrWhiteSpace(erg.Schlag.QSNr) Then
                    Dim qsnr = CInt(erg.Schlag.QSNr)
                    Satz = DModell.Grunddaten.SatzDaten.SatzListe.Values.Where(Function(Sa) Sa.QSNummer = qsnr).FirstOrDefault
                    If Satz Is Nothing Then
                        Slg = DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(SL) SL.QSNummer = qsnr).FirstOrDefault
                    Else
                        Slg = Satz.Schlag
                    End If
                    LogEintragen(Slg, Satz, Datum, PDF, DModell.Stammdaten.DokumentTyp.GetElement(39))
                    Dim Liste As New List(Of String) From {Datei, PDF}

                    Return Liste
                End If

            End If
            Return Nothing


        End Function
        Private Sub LogEintragen(Schlag As Schlag, Satz As Satz, Datum As String, Datei As String, Typ As DokumentTyp)
            ' The log is looked up by file name, so re-importing the same PDF updates the existing
            ' entry and resets Gesendet instead of adding another.
            Dim log = DModell.Grunddaten.KommunikationsLog.LogListe.Values.Where(Function(L) L.Datei = Datei).FirstOrDefault
            If log Is Nothing Then
                log = New Datenmodel.GrundDaten.KommunikationsLogs.KommunikationsLog(DModell.Grunddaten.KommunikationsLog)
                log.CreateNewId()
            End If
            log.Datum = CDate(Datum)
            log.Schlag = Schlag
            log.Satz = Satz
            ' Betrieb is only set with a Schlag, so a reused entry keeps its earlier Betrieb when
            ' none is found.
            If Schlag IsNot Nothing Then
                log.Betrieb = Schlag.Betrieb
            End If
            log.Gesendet = False
            log.DokumentTyp = Typ
            log.Datei = Datei
            querys.AddRange(log.Speichern(False, True, Nothing))

        End Sub
    End Class
End Namespace
