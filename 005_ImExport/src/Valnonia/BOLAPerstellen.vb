' Builds soil and residue sample orders for the Valnonia lab from fields (Schlag) and plantings
' (Satz), lets the user pick and set them up in a dialog, and then sends the chosen ones as JSON
' files. A ProbeBestellen overload checks the culture mapping and calls ProbenWahl, which adds
' entries to ProbenListe. ShowProbenwahl opens the dialog and, once it is confirmed, calls
' ProbeJSONerstellen for each selected detail. ProbeJSONerstellen fills ProbenMap with file texts
' and querys with log-entry saves. ShowProbenwahl then runs querys in one database call and hands
' ProbenMap to ValnoniaFtpClient. ProbenListe, querys and ProbenMap are instance fields that are
' never cleared here, so they keep growing over every batch ordered through the same instance.
Imports System.Collections.ObjectModel
Imports System.IO

Imports Datenmodel
Imports Datenmodel.Berechnungen.Duengung
Imports Datenmodel.Berechnungen
Imports Datenmodel.Buchen

Imports Datenmodel.Datenbank
Imports Datenmodel.GrundDaten.Abfragen
Imports Datenmodel.GrundDaten.Bodenproben
Imports Datenmodel.GrundDaten.KommunikationsLogs
Imports Datenmodel.GrundDaten.Kulturen

Imports Datenmodel.GrundDaten.Saetze
Imports Datenmodel.GrundDaten.Schlaege
Imports Datenmodel.GrundDaten.Duengungen
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stuff.KeyFunktionen
Imports ImExport.Valnonia
Imports ImExport.Valnonia.Auftrag
Imports Newtonsoft.Json
Imports Datenmodel.GrundDaten.BetriebsNummern
Imports Datenmodel.GrundDaten.Betriebe

Namespace Valnonia
''' <summary>
''' View model for ordering lab samples; ProbenwahlZeigen sets it as DataContext of the selection
''' dialog, so its public list and default properties supply the dialog's choices.
''' </summary>
Public Class BOLAPerstellen
    Inherits ViewModelMaster
    ''' <summary>
    ''' Keys 0 to 3 match the values stored in Probe.DüngeEmpfehlung and are read back when the
    ''' order is built; key 0 sends an empty text, and any key outside 0 to 3 makes the Dictionary
    ''' indexer throw KeyNotFoundException.
    ''' </summary>
    Public Property DüngeEmpfehlungsListe As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' Receives one ProbeSchlag for each ProbenWahl call; nothing removes entries, so a later order
    ''' on the same instance also shows and can resend the earlier fields.
    ''' </summary>
    Public Property ProbenListe As New System.Collections.ObjectModel.ObservableCollection(Of ProbeSchlag)
    ''' <summary>
    ''' Collects the queries returned by each KommunikationsLog.Speichern call in
    ''' ProbeJSONerstellen, so that ShowProbenwahl can run them all in one DModell.Query call.
    ''' </summary>
    Dim querys As New List(Of Query)

    ''' <summary>
    ''' Fills the recommendation choices in key order 0 to 3, the order the dialog lists them in.
    ''' </summary>
    Public Sub New()
        DüngeEmpfehlungsListe(0) = ""
        DüngeEmpfehlungsListe(1) = "Kopfdüngung"
        DüngeEmpfehlungsListe(2) = "Bedarfsermittlung"
        DüngeEmpfehlungsListe(3) = "Beides"
    End Sub
    ''' <summary>
    ''' For one planting: only the planting's own culture is checked, and only that planting is
    ''' offered, not the field's other plantings.
    ''' </summary>
    Public Sub ProbeBestellen(Satz As Datenmodel.GrundDaten.Saetze.Satz)
        If ValnoniaKulturPruefen(Satz.Kultur) Then
            ProbenWahl(Satz.Schlag, Satz)
            ShowProbenwahl()
        End If


    End Sub
    ''' <summary>
    ''' For a whole field: a null field returns with no message, and the check uses the field's main
    ''' culture.
    ''' </summary>
    Public Sub ProbeBestellen(Schlag As Datenmodel.GrundDaten.Schlaege.Schlag)

        If Schlag Is Nothing Then Exit Sub
        If ValnoniaKulturPruefen(Schlag.Hauptkultur) Then
            ProbenWahl(Schlag, Nothing)
            ShowProbenwahl()
        End If
    End Sub

    ''' <summary>
    ''' Adds every field before a single dialog is shown; the first unmapped culture ends the whole
    ''' sub with no dialog, but fields already added stay in ProbenListe.
    ''' </summary>
    Public Sub ProbeBestellen(ZListe As List(Of BuchungsZuordnung))

        ' A planting on the entry only picks which culture is checked; ProbenWahl is passed
        ' Nothing, so the field's full active planting list is offered.
        For Each Z In ZListe
            If Z.Satz IsNot Nothing Then
                If Not ValnoniaKulturPruefen(Z.Satz.Kultur) Then Exit Sub
            Else
                If Not ValnoniaKulturPruefen(Z.Schlag.Hauptkultur) Then Exit Sub
            End If
            ProbenWahl(Z.Schlag, Nothing)
        Next
        ShowProbenwahl()
    End Sub
    ''' <summary>
    ''' Container cultures pass without a Valnonia mapping. Every other culture needs one.
    ''' </summary>
    Private Function ValnoniaKulturPruefen(Kultur As Datenmodel.GrundDaten.Kulturen.Kultur) As Boolean
        ' Shows the message once and returns False, so the caller skips the dialog.
        If Kultur.ValnoniaKultur Is Nothing AndAlso Kultur.IstContainer = False Then
            MsgBox("Die Kultur " & Kultur.Name & " hat keine Zuordnung zu einer Kultur der Valnonia", MsgBoxStyle.Information, "ProFlura")
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Groups the sample details of one field: a given planting yields one detail, a planting-based
    ''' field yields one detail per active, non-deleted planting, and any other field yields a
    ''' single field-level detail. A planting-based field whose list holds only deleted or inactive
    ''' plantings yields a ProbeSchlag with no details.
    ''' </summary>
    Private Sub ProbenWahl(Schlag As Datenmodel.GrundDaten.Schlaege.Schlag, Satz As Datenmodel.GrundDaten.Saetze.Satz)

        Dim pschlag As New ProbeSchlag(Me, Schlag)

        If Satz IsNot Nothing Then
            pschlag.ProbenListe.Add(New VmProbenDetail(Me, Schlag, Satz))
        Else
            If Schlag.Satzanbau = True AndAlso Schlag.SatzListe IsNot Nothing Then
                For Each S In Schlag.SatzListe
                    If S.geloescht Then Continue For
                    If Not S.Aktiv Then Continue For
                    pschlag.ProbenListe.Add(New VmProbenDetail(Me, Schlag, S))
                Next

            Else
                pschlag.ProbenListe.Add(New VmProbenDetail(Me, Schlag, Nothing))
            End If
        End If

        ProbenListe.Add(pschlag)

    End Sub
    ''' <summary>
    ''' The order of steps matters: the JSON pass fills both querys and ProbenMap, the queries are
    ''' saved, and only then are the files sent. If the dialog is cancelled, nothing is saved or
    ''' sent, but ProbenListe keeps its entries.
    ''' </summary>
    Private Sub ShowProbenwahl()

        If ProbenwahlZeigen() Then
            For Each Probe In ProbenListe
                For Each Gewaehlt In Probe.ProbenListe
                    ' Beproben is the per-detail selection made in the dialog; unselected details
                    ' produce no file and no log entry.
                    If Gewaehlt.Beproben Then
                        ' Passes the detail's own planting, which is Nothing for field-level
                        ' details, so the ID, QS number and coordinates come from the field.
                        ProbeJSONerstellen(Gewaehlt, Gewaehlt.Satz)
                    End If
                Next
            Next
            If querys.Count > 0 Then DModell.Query(querys, False, False)


            Dim fclient As New ValnoniaFtpClient
            ' Every entry of ProbenMap is handed over, with the key as file name and the value as
            ' file content, including entries from earlier batches on this instance.
            fclient.DateienSenden(ProbenMap)

            ' In the support configuration, the same files are also written to a local export
            ' folder. An exception stops the loop, leaves the remaining files unwritten and is not
            ' reported.
            If DModell.IstSupportConfig Then
                Try
                    Dim Verzeichnis As String = "C:\Sonstiges\Valnonia\Export"

                    For Each Porbe In ProbenMap
                        Using writer As New StreamWriter(Path.Combine(Verzeichnis, Porbe.Key))
                            writer.Write(Porbe.Value)
                        End Using
                    Next

                Catch ex As Exception

                End Try
            End If
        End If
    End Sub
    ''' <summary>The dialog where the user chooses the samples; True when confirmed.</summary>
    Protected Overridable Function ProbenwahlZeigen() As Boolean
        ' ShowDialog returns a nullable Boolean, and comparing it with True gives False both for a
        ' cancelled dialog and for Nothing.
        Dim pfenster As New fwpValnoniaProbe
        pfenster.DataContext = Me
        pfenster.Owner = DModell.MainWindow
        Return pfenster.ShowDialog = True
    End Function
    ''' <summary>
    ''' The single ProbeNahme choice is used for every sample of the batch, as Boden.Probenahme for
    ''' soil samples and as Rueckstand.Anlieferung for residue samples.
    ''' </summary>
    Public Property ProbeNahmeListe As New List(Of String) From {"Feldprobe", "Abholung", "Anlieferung"}
    Public Property ProbeNahme As String = "Feldprobe"
    Public Property ProbenTiefeListe As New List(Of String) From {"15", "30", "60", "90"}
    Public Property ErnteStatusListe As New List(Of String) From {"", "vor Ernte", "bei Ernte", "Erntezeitraum", "Lagerware"}
    Public Property QSProbenartListe As New List(Of String) From {"Pflichtprobe", "Freiwilligeprobe", "Freiprobe", "Vorernteprobe"}
    Public Property BioListe As New List(Of String) From {"Nein", "Umstellung", "Ja"}
    ''' <summary>
    ''' When a variant is chosen, only its Name is written into the Nmin culture as Variante; the
    ''' Typ value is not read in this file.
    ''' </summary>
    Public Property VariantenListe As New List(Of ProbenInfo) From
            {New ProbenInfo("Früh", ProbenInfoArt.Früh),
             New ProbenInfo("Standart", ProbenInfoArt.Standart),
             New ProbenInfo("Herbst", ProbenInfoArt.Herbst),
             New ProbenInfo("Über Winter", ProbenInfoArt.ÜberWinter),
             New ProbenInfo("Schnell", ProbenInfoArt.Schnell),
             New ProbenInfo("Mittelschnell", ProbenInfoArt.Mittelschnell),
             New ProbenInfo("Langsam", ProbenInfoArt.Langsam)}

    ''' <summary>
    ''' When a start variant is chosen, its Name becomes the Status of the main Nmin culture; the
    ''' alternative culture always gets the fixed text "Vor Pflanzung" instead.
    ''' </summary>
    Public Property StartVariantenListe As New List(Of ProbenInfo) From
            {New ProbenInfo("Vor Pflanzung", ProbenInfoArt.VorPflanzung),
             New ProbenInfo("Vor Saat", ProbenInfoArt.VorSaat),
             New ProbenInfo("Nach Pflanzung", ProbenInfoArt.NachPflanzung),
             New ProbenInfo("Nach Saat", ProbenInfoArt.NachSaat),
             New ProbenInfo("Ernte in 25 Tage", ProbenInfoArt.ErnteIn25Tage),
             New ProbenInfo("Abschlußmessung", ProbenInfoArt.Abschlussmessung)}
    ''' <summary>
    ''' Pairs the display text of a variant with its ProbenInfoArt value for the dialog lists.
    ''' </summary>
    Public Class ProbenInfo
        Public Sub New(n As String, t As ProbenInfoArt)
            Name = n
            Typ = t
        End Sub

        Public Property Name As String
        Public Property Typ As ProbenInfoArt
    End Class

    ''' <summary>
    ''' Maps file name (ID plus ".json") to the JSON text that is sent. ProbeJSONerstellen counts
    ''' ProbeNr up until the key is new, so no order of the batch replaces another.
    ''' </summary>
    Private ProbenMap As New Dictionary(Of String, String)
    ''' <summary>
    ''' Builds one BOLPAprobe order for a chosen detail in fixed steps: sample counter, QS number,
    ''' unique ID, farm data, field data, coordinates, sampling period and the sample-type blocks.
    ''' It then serializes the order with Newtonsoft.Json, records it as a KommunikationsLog entry
    ''' and stores the same text in ProbenMap.
    ''' </summary>
    Private Sub ProbeJSONerstellen(Probe As VmProbenDetail, Satz As Satz)

        Dim probeSatz = Satz
        Dim probeSchlag = Probe.Schlag
        Dim bodenprobe As Boolean = False
        Dim analyse As Boolean = False
        Dim rueckstand As Boolean = False

        ' The counter starts at the number of earlier log entries for the same planting, or for
        ' the same field without a planting, matched by object reference. For example, two earlier
        ' orders for a planting give ProbeNr 2.
        Dim ProbeNr As Integer
        If probeSatz Is Nothing Then
            ProbeNr = DModell.Grunddaten.KommunikationsLog.LogListe.Values.Where(Function(klog) klog.Schlag Is probeSchlag AndAlso klog.Satz Is Nothing).Count
        Else
            ProbeNr = DModell.Grunddaten.KommunikationsLog.LogListe.Values.Where(Function(klog) klog.Satz Is probeSatz).Count

        End If


        ' The QS number goes on the field when it has no plantings or no planting is ordered, and on
        ' the planting otherwise.
        ' It is assigned only while it is 0 and is saved at once, so later orders reuse the same
        ' number.
        If probeSchlag.SatzListe Is Nothing Then
            If probeSchlag.QSNummer = 0 Then
                ' Takes the next free number, for example 42 when GetLastQSNummer returns 41, and
                ' saves the object at once.
                probeSchlag.QSNummer = DModell.GetLastQSNummer + 1
                probeSchlag.Speichern(True, True, Nothing)
            End If

        Else
            ' With plantings present and one given, the number goes on the planting, so two
            ' plantings of the same field carry different QS numbers.
            If probeSchlag.SatzListe.Count = 0 OrElse probeSatz Is Nothing Then
                If probeSchlag.QSNummer = 0 Then
                    probeSchlag.QSNummer = DModell.GetLastQSNummer + 1
                    probeSchlag.Speichern(True, True, Nothing)
                End If

            Else
                If probeSatz.QSNummer = 0 Then
                    probeSatz.QSNummer = DModell.GetLastQSNummer + 1
                    probeSatz.Speichern(True, True, Nothing)
                End If

            End If

        End If

        Dim Auftrag = New BOLPAprobe
        ' The order ID has the form yyyyMMdd-SchlagNr-NutzNummer-ProbeNr. For SchlagNr 12,
        ' NutzNummer 1 and ProbeNr 0 the parts after the date add "-12-1-0", giving 15 characters
        ' in all.
        ' ProbeNr counts up while the cut ID is already used by another order of this batch.
        Dim IdString As String
        Do
            ' The date part always has eight digits because month and day are padded to two
            ' places.
            IdString = $"{Now.Year}{Now.Month:00}{Now.Day:00}-{probeSchlag.SchlagNr}-{probeSchlag.NutzNummer}-{ProbeNr}"

            If Satz IsNot Nothing Then IdString = IdString & "-" & probeSatz.Name

            ' The cut can make IDs equal. For example, "yyyyMMdd-12-1-0-Satz10" has 22 characters
            ' and becomes "yyyyMMdd-12-1-0-Satz1". The plantings "Satz10" and "Satz11" then
            ' collide, and the loop raises ProbeNr to 1 for the second one.
            If IdString.Length > 20 Then IdString = IdString.Substring(0, 20)
            ' ProbenMap only gets the key after the order is complete, so the check protects
            ' against IDs already produced earlier in this batch or on this instance.
            If Not ProbenMap.ContainsKey(IdString & ".json") Then Exit Do
            ProbeNr += 1
        Loop
        Auftrag.Betrieb = New Global.ImExport.Valnonia.Auftrag.Betrieb
        Auftrag.Betrieb.AuftragsNr = IdString

        Auftrag.Betrieb.Name = DModell.AktuellerBetrieb.Name
        ' The customer number comes from the first displayed farm number of type
        ' NummernArt.Valnonia, and GGN from the first displayed number whose type id is 1. If
        ' there is no such number, the field stays unset.
        Dim BNKunde = DModell.AktuellerBetrieb.Betriebsnummern.Values.FirstOrDefault(Function(N) N.Anzeigen AndAlso N.ZugeordneteNummer.Id = Datenmodel.Stammdaten.NummernArt.Valnonia)
        If BNKunde IsNot Nothing Then Auftrag.Betrieb.KundenNr = BNKunde.Nummer
        Dim BNGGN = DModell.AktuellerBetrieb.Betriebsnummern.Values.FirstOrDefault(Function(N) N.Anzeigen AndAlso N.ZugeordneteNummer.Id = 1)
        If BNGGN IsNot Nothing Then Auftrag.Betrieb.GGN = BNGGN.Nummer
        Auftrag.Betrieb.Ort = DModell.AktuellerBetrieb.Kontakt.Ort
        ' The detail's invoice option replaces the recipient with a fixed name.
        If Probe.RechnungAnSydelix Then Auftrag.Betrieb.Rechnungsempfaenger = "Symedex für Obst und Gemüse e.G."


        Auftrag.Schlag = New Global.ImExport.Valnonia.Auftrag.Schlag
        Auftrag.Schlag.Schlagbezeichnung = probeSchlag.Name
        Auftrag.Schlag.Schlaggroesse = probeSchlag.Flaeche
        ' PlanNr is built from text. For example, SchlagNr 12 with NutzNummer 2 gives "12/2", and
        ' a planting "S3" then makes it "12/2 - S3". For NutzNummer 0 or 1, no suffix is added.
        Auftrag.Schlag.PlanNr = probeSchlag.SchlagNr
        If probeSchlag.NutzNummer > 1 Then
            Auftrag.Schlag.PlanNr &= "/" & probeSchlag.NutzNummer
        End If

        ' Without a planting, the size, the early-crop flag and the QS number come from the field;
        ' otherwise they come from the planting.
        If probeSatz Is Nothing Then
            Auftrag.Schlag.Satzgroesse = probeSchlag.Flaeche
            Auftrag.Schlag.FreilandFolie = If(probeSchlag.IstVerfrueht, "Ja", "Nein")
            Auftrag.Schlag.QSNr = probeSchlag.QSNummer

        Else
            Auftrag.Schlag.Satzgroesse = probeSatz.Flaeche
            Auftrag.Schlag.FreilandFolie = If(probeSatz.IstVerfrueht, "Ja", "Nein")
            Auftrag.Schlag.SatzNr = probeSatz.Name
            Auftrag.Schlag.PlanNr &= " - " & probeSatz.Name
            Auftrag.Schlag.QSNr = probeSatz.QSNummer

        End If
        Auftrag.Schlag.Freiland = "Ja"
        ' Reads as (GeoDaten Is Nothing) = False, so this branch runs only when a planting is
        ' given and it has geo data. The single point is then always the planting's centre, while
        ' the area is the planting polygon or, for any other line type, the field polygon.
        If probeSatz?.GeoDaten Is Nothing = False Then

            Auftrag.Schlag.KoordinatenEinzelpunkt = New Global.ImExport.Valnonia.Auftrag.KoordinatenEinzelpunkt()
            Dim punkt = probeSatz.GeoDaten.CenterPoint
            ' Y is written as north and X as east.
            Auftrag.Schlag.KoordinatenEinzelpunkt.Nord = punkt.Y
            Auftrag.Schlag.KoordinatenEinzelpunkt.Ost = punkt.X
            If probeSatz.GeoDaten.LinienTyp = GrundDaten.GeoDaten.GeoDetailTyp.Polygon Then
                ' Nord and Ost are filled in step as parallel lists, with one pair per polygon
                ' point in polygon order.
                Dim Flächenkoordinaten As New Global.ImExport.Valnonia.Ergebnis.KoordinatenFlaeche()
                Auftrag.Schlag.KoordinatenFlaeche = Flächenkoordinaten
                For Each Gp In probeSatz.GeoDaten.Polygon
                    punkt = Gp
                    Flächenkoordinaten.Nord.Add(punkt.Y)
                    Flächenkoordinaten.Ost.Add(punkt.X)
                Next

            Else
                If probeSchlag.GeoDaten IsNot Nothing Then
                    Dim Flächenkoordinaten As New Global.ImExport.Valnonia.Ergebnis.KoordinatenFlaeche()
                    Auftrag.Schlag.KoordinatenFlaeche = Flächenkoordinaten
                    For Each Gp In probeSchlag.GeoDaten.Polygon
                        punkt = Gp
                        Flächenkoordinaten.Nord.Add(punkt.Y)
                        Flächenkoordinaten.Ost.Add(punkt.X)
                    Next
                End If
            End If
        Else
            ' Without planting geo data, no single point is sent, only the field polygon when the
            ' field has one.
            If probeSchlag.GeoDaten IsNot Nothing Then
                Dim Flächenkoordinaten As New Global.ImExport.Valnonia.Ergebnis.KoordinatenFlaeche()
                Auftrag.Schlag.KoordinatenFlaeche = Flächenkoordinaten
                For Each Gp In probeSchlag.GeoDaten.Polygon
                    Dim punkt = Gp
                    Flächenkoordinaten.Nord.Add(punkt.Y)
                    Flächenkoordinaten.Ost.Add(punkt.X)
                Next
            End If
        End If

        Auftrag.Probezeitraum = New Global.ImExport.Valnonia.Auftrag.Probezeitraum()
        ' ToShortDateString follows the current culture's date format, unlike the harvest dates of
        ' residue samples, which use a fixed format.
        Auftrag.Probezeitraum.ProbenahmeVom = Probe.ProbeDatumAm.ToShortDateString
        Auftrag.Probezeitraum.ProbenahmeBis = Probe.ProbeDatumBis.ToShortDateString
        Auftrag.Probezeitraum.ErgebnisAm = Probe.ProbeErgebnis.ToShortDateString
        If Not String.IsNullOrWhiteSpace(Probe.Bemerkung) Then Auftrag.Probezeitraum.BemerkungfuerProbenehmer = Probe.Bemerkung
        If Not String.IsNullOrWhiteSpace(Probe.Bereich) Then Auftrag.Schlag.LeitungenProbebereich = Probe.Bereich

        ' Both texts stay empty for an unmapped container culture, and in that case the empty
        ' values are sent in the residue and PK blocks.
        Dim Unterkultur As String = ""
        Dim Kultur As String = ""

        ' And is not short-circuiting, so Hauptkultur is read even when a Valnonia culture is set.
        ' When the culture is not mapped, only a message is shown, and no JSON, log entry or file
        ' is produced for this sample. Container cultures pass without a mapping and leave Kultur
        ' and Unterkultur empty.
        If Probe.ValnoniaKultur Is Nothing And probeSchlag.Hauptkultur.IstContainer = False Then
            Dim meldung As String = "Schlag: " & probeSchlag.Name & vbCrLf
            If probeSatz IsNot Nothing Then meldung &= "Satz:   " & probeSatz.Name & vbCrLf
            meldung &= vbCrLf & "Kultur: " & If(probeSatz Is Nothing, probeSchlag.Hauptkultur.Name, probeSatz.Kultur.Name) & vbCrLf & vbCrLf & "Kultur ist keiner Valnonia-Kultur zugeordnet."
            MsgBox(meldung, MsgBoxStyle.Information, "ProFlura")
        Else
            If Probe.ValnoniaKultur IsNot Nothing Then
                Kultur = Probe.ValnoniaKultur.Kultur
                Unterkultur = Probe.ValnoniaKultur.Name
            End If
            Auftrag.Probenarten = New Global.ImExport.Valnonia.Auftrag.Probenart()

            ' Nmin and soil analysis are independent options of one soil sample, and each fills
            ' its own block and its own flag for the later document type.
            If Probe.ProbenArt = ValnoniaProbenArt.Bodenprobe Then
                Auftrag.Probenarten.Boden = New Global.ImExport.Valnonia.Auftrag.Boden()
                Auftrag.Probenarten.Boden.Probenahme = ProbeNahme
                Auftrag.Probenarten.Boden.Probenahmetiefe = Probe.ProbenTiefe
                ' Nitrate is always requested with Nmin; ammonium only when chosen.
                If Probe.Nmin Then
                    bodenprobe = True
                    Auftrag.Probenarten.Boden.Stickstoff = New Global.ImExport.Valnonia.Auftrag.Stickstoff()
                    With Auftrag.Probenarten.Boden.Stickstoff
                        .NO3N = True
                        .NH4N = Probe.NH4Probe
                        ' The Nmin culture block needs a mapped culture, so a container culture
                        ' sends Nmin with no culture data and no fertilizer list.
                        If Probe.ValnoniaKultur IsNot Nothing Then
                            Dim nmin = New Global.ImExport.Valnonia.Auftrag.KulturNmin
                            nmin.Kultur = Kultur
                            nmin.Unterkultur = Unterkultur
                            If Probe.Pflanzdatum.HasValue Then nmin.PflanzSaatDatum = Probe.Pflanzdatum.Value.ToShortDateString
                            If Probe.EinarbeitungsDatum.HasValue Then nmin.Vorkultureingearbeitetam = Probe.EinarbeitungsDatum.Value.ToShortDateString
                            nmin.ErnteresteAbgefahren = Probe.ErnteResteAbgefahren
                            If Probe.Variante IsNot Nothing Then nmin.Variante = Probe.Variante.Name
                            If Probe.Pflanzdatum.HasValue Then nmin.PflanzSaatDatum = Probe.Pflanzdatum.Value.ToShortDateString

                            If Probe.StartVariante IsNot Nothing Then nmin.Status = Probe.StartVariante.Name

                            nmin.Bodenhumusgehalt = Probe.IstHumos
                            nmin.DuengeEmpfehlung = DüngeEmpfehlungsListe(Probe.DüngeEmpfehlung)
                            ' The fertilizer block is created when either list has entries.
                            ' Mineral fertilizers are always listed, organic ones only for a
                            ' demand calculation, so a demand-free order with only organic entries
                            ' sends an empty block. N values are rounded to one decimal, for
                            ' example 40.27 to 40.3.
                            If Probe.MinDungListe.Count > 0 OrElse Probe.OrgDungListe.Count > 0 Then

                                .Duengemittel = New Global.ImExport.Valnonia.Auftrag.Duengemittel
                                Dim Min As New List(Of Global.ImExport.Valnonia.Auftrag.Mineralisch)
                                For Each MinDung In Probe.MinDungListe
                                    Min.Add(New Global.ImExport.Valnonia.Auftrag.Mineralisch With {.Datum = MinDung.Datum.ToShortDateString, .Name = MinDung.Name, .NGehalt = MinDung.NGehalt, .Wert = Math.Round(MinDung.NWert, 1)})
                                Next
                                If Min.Count > 0 Then .Duengemittel.Mineralisch = Min.ToArray
                                If Probe.IstBedarfsrechnung Then
                                    Dim Org As New List(Of Global.ImExport.Valnonia.Auftrag.Organisch)
                                    For Each OrgDung In Probe.OrgDungListe
                                        Org.Add(New Global.ImExport.Valnonia.Auftrag.Organisch With {.Datum = OrgDung.Datum.ToShortDateString, .Art = OrgDung.Art, .Einheit = OrgDung.Einheit, .Menge = OrgDung.Menge, .Wert = Math.Round(OrgDung.NWert, 1)})
                                    Next
                                    If Org.Count > 0 Then
                                        .Duengemittel.Organisch = Org.ToArray

                                    End If
                                End If
                            End If


                            .KulturNmin.Add(nmin)
                            ' A mapped alternative culture adds a second Nmin culture with the
                            ' same residue, humus, recommendation and incorporation data, but no
                            ' planting date, variant or fertilizers.
                            If Probe.AlternativKultur.ValnoniaKultur IsNot Nothing Then

                                Dim nmin2 = New Global.ImExport.Valnonia.Auftrag.KulturNmin

                                nmin2.Unterkultur = Probe.AlternativKultur.ValnoniaKultur.Name
                                nmin2.Kultur = Probe.AlternativKultur.ValnoniaKultur.Kultur
                                nmin2.ErnteresteAbgefahren = Probe.ErnteResteAbgefahren
                                nmin2.Bodenhumusgehalt = Probe.IstHumos
                                nmin2.Status = "Vor Pflanzung"
                                nmin2.DuengeEmpfehlung = DüngeEmpfehlungsListe(Probe.DüngeEmpfehlung)
                                If Probe.EinarbeitungsDatum.HasValue Then nmin2.Vorkultureingearbeitetam = Probe.EinarbeitungsDatum.Value.ToShortDateString


                                .KulturNmin.Add(nmin2)
                            End If
                        End If
                        ' Deductions for catch crop and previous crop are sent only when
                        ' NutzNummer is 0.
                        If probeSchlag.NutzNummer = 0 Then
                            .Abschlaege = New Global.ImExport.Valnonia.Auftrag.Abschlaege


                            Dim Zfrucht As Boolean
                            ' Any value other than keine creates the catch-crop block and sets
                            ' Zfrucht. The Select below sets exactly one of the eight flags, and a
                            ' value not listed leaves the block with all flags unset.
                            Dim zfrosterDüngung = probeSchlag.ZwischenfruchtAnbau()
                            If zfrosterDüngung <> ZwischenfruchtAnbau.keine Then
                                .Abschlaege.Zwischenfrucht = New Global.ImExport.Valnonia.Auftrag.Zwischenfrucht
                                Zfrucht = True
                                With .Abschlaege.Zwischenfrucht
                                    Select Case probeSchlag.ZwischenfruchtAnbau
                                        Case ZwischenfruchtAnbau.Leguminose_abgefroren
                                            .Leguminoseab = True
                                        Case ZwischenfruchtAnbau.Leguminose_eingearbeitet_Frühjahr
                                            .LeguminoseFruehjahr = True
                                        Case ZwischenfruchtAnbau.Leguminose_mit_Nutzung
                                            .Futterleguminosen = True
                                        Case ZwischenfruchtAnbau.Legumionse_eingearbeitet_Herbst
                                            .LeguminoseHerbst = True
                                        Case ZwischenfruchtAnbau.NichtLegu_abgefroren
                                            .Nichtleguminoseab = True
                                        Case ZwischenfruchtAnbau.NichtLegu_eingearbeitet_Frühjahr
                                            .NichtleguminoseFruehjahr = True
                                        Case ZwischenfruchtAnbau.NichtLegu_eingearbeitet_Herbst
                                            .NichtleguminoseHerbst = True
                                        Case ZwischenfruchtAnbau.NichtLegu_mit_Nutzung
                                            .ZwischenfruechteNutzung = True
                                    End Select
                                End With

                            End If
                            Dim Vorfrucht = probeSchlag.OrganischeVorjahresduengung(Zfrucht)
                            .Abschlaege.Vorfrucht = New Global.ImExport.Valnonia.Auftrag.Vorfrucht

                            ' The previous crop is the main culture of the preceding field
                            ' (Vorschlag) when there is one, and otherwise the field's Vorkultur.
                            Dim Kategorie = If(probeSchlag.Vorschlag IsNot Nothing, probeSchlag.Vorschlag.Hauptkultur, probeSchlag.Vorkultur)
                            ' Category "A" is mapped by AltId, with any id not listed counting as
                            ' Getreide; "F" counts as grassland; "G" and "H" count as vegetables
                            ' or cabbage vegetables; "O" is decided by culture group. Any other
                            ' key leaves every previous-crop flag unset.
                            Select Case Kategorie.Kulturgruppe.KulturKategorie.Key
                                Case "A"
                                    With .Abschlaege.Vorfrucht
                                        Select Case Kategorie.AltId
                                            Case 24, 25
                                                .Koernermais = True
                                            Case 26, 54
                                                .Silomais = True
                                            Case 27, 28, 29, 268
                                                .Koernerleguminosen = True
                                            Case 31, 233
                                                .Raps = True
                                            Case 33, 36, 38
                                                .Zuckerrueben = True
                                            Case 35, 234
                                                .Kartoffel = True
                                            Case 42, 43, 46, 47, 281, 282
                                                .Kleegras = True
                                            Case 45
                                                .Luzerne = True
                                            Case 48
                                                .Klee = True
                                            Case 49, 242, 243
                                                .Bracheohne = True
                                            Case 50, 51
                                                .Brachemit = True
                                            Case 285
                                                .Feldgras = True
                                            Case 286, 287, 363
                                                .Dauerbrache = True
                                            Case Else
                                                .Getreide = True
                                        End Select
                                    End With
                                Case "F"
                                    .Abschlaege.Vorfrucht.Gruenland = True
                                Case "G", "H"

                                    ' For a container culture, the cabbage decision comes from the
                                    ' preceding field, and without one it falls back to plain
                                    ' vegetables.
                                    If Kategorie.IstContainer Then
                                        If probeSchlag.Vorschlag IsNot Nothing Then
                                            If probeSchlag.Vorschlag.VorKulturGemüseIstKohl Then
                                                .Abschlaege.Vorfrucht.Kohlgemuese = True
                                            Else
                                                .Abschlaege.Vorfrucht.Gemuese = True
                                            End If

                                        Else
                                            .Abschlaege.Vorfrucht.Gemuese = True
                                        End If


                                    Else
                                        If Kategorie.KohlGemuese Then
                                            .Abschlaege.Vorfrucht.Kohlgemuese = True
                                        Else
                                            .Abschlaege.Vorfrucht.Gemuese = True
                                        End If

                                    End If

                                Case "O"
                                    ' The culture group is compared with the UUID built from value
                                    ' 67. When it does not match, grassland is set only if the
                                    ' current main culture is not also in category "O", so two "O"
                                    ' crops in a row set no flag.
                                    If Kategorie.Kulturgruppe.Id = GetUUIDfromValue(UUIDArt.Kulturgruppe, 67, Nothing) Then
                                        .Abschlaege.Vorfrucht.Gemuese = True
                                    Else
                                        If probeSchlag.Hauptkultur.Kulturgruppe.KulturKategorie.Key <> "O" Then
                                            .Abschlaege.Vorfrucht.Gruenland = True
                                        End If

                                    End If

                            End Select
                        End If
                    End With
                End If

                ' The Boden object already exists at this point, because it is created for every
                ' soil sample before the Nmin check.
                If Probe.Bodenanalyse Then
                    analyse = True
                    Auftrag.Probenarten.Boden.Bodenanalyse = New Global.ImExport.Valnonia.Auftrag.Bodenanalyse()


                    With Auftrag.Probenarten.Boden.Bodenanalyse

                        ' Always exactly one PK culture, whose Unterkultur is empty when the
                        ' culture is not mapped.
                        .KulturPK = {New Global.ImExport.Valnonia.Auftrag.KulturPK With {.ErnteresteStrohabfuhr = Probe.ErnterestStroh, .Unterkultur = Unterkultur}}
                        If Probe.PKMG Then
                            .Grundnaehrstoffe = New Global.ImExport.Valnonia.Auftrag.Grundnaehrstoffe
                            .Grundnaehrstoffe.phWertPKMg = True

                        End If
                        ' Free text alone also creates this block, with every flag False; the text
                        ' itself is written only in the trace-nutrient block below.
                        If Probe.Humus Or Probe.Smin Or Probe.Sges Or Probe.Nges Or
                                  Probe.Kalkgemessen Or Probe.Kalkgeschaetzt Or Probe.Salzgehalt Or Probe.CNver Or
                                  Not String.IsNullOrWhiteSpace(Probe.Sonstiges) Then
                            .Sonstige = New Global.ImExport.Valnonia.Auftrag.Sonstige
                            .Sonstige.Humus = Probe.Humus
                            .Sonstige.Smin = Probe.Smin
                            .Sonstige.SGesamt = Probe.Sges
                            .Sonstige.NGesamt = Probe.Nges
                            .Sonstige.FreierKalkhalbquantitativ = Probe.Kalkgemessen
                            .Sonstige.FreierKalkScheibler = Probe.Kalkgeschaetzt
                            .Sonstige.Salzgehalt = Probe.Salzgehalt
                            .Sonstige.CNVerhaeltnis = Probe.CNver

                        End If
                        If Probe.Bor Or Probe.Ca Or Probe.Eisen Or Probe.Cu Or Probe.Mangan Or Probe.Molybdaen Or Probe.Natrium Or Probe.Selen Or Probe.Zink Or
                                   Not String.IsNullOrWhiteSpace(Probe.Sonstiges) Then
                            .Spurennaehrstoffe = New Global.ImExport.Valnonia.Auftrag.Spurennaehrstoffe
                            .Spurennaehrstoffe.Bor = Probe.Bor
                            .Spurennaehrstoffe.CalciumPflanzenverfuegbar = Probe.Ca
                            .Spurennaehrstoffe.Eisen = Probe.Eisen
                            .Spurennaehrstoffe.Kupfer = Probe.Cu
                            .Spurennaehrstoffe.Mangan = Probe.Mangan
                            .Spurennaehrstoffe.Molybdaen = Probe.Molybdaen
                            .Spurennaehrstoffe.Natrium = Probe.Natrium
                            .Spurennaehrstoffe.Selen = Probe.Selen
                            .Spurennaehrstoffe.Zink = Probe.Zink
                            .Spurennaehrstoffe.Sonstige = Probe.Sonstiges
                        End If
                    End With
                End If

            ElseIf Probe.ProbenArt = ValnoniaProbenArt.Rueckstandsprobe Then
                ' Residue samples set only the residue flag, which takes priority when the
                ' document type is chosen.
                rueckstand = True
                Auftrag.Probenarten.Rueckstand = New Global.ImExport.Valnonia.Auftrag.Rueckstand()
                With Auftrag.Probenarten.Rueckstand
                    .Kultur = Kultur
                    .Unterkultur = Unterkultur
                    .Anlieferung = ProbeNahme
                    If Not String.IsNullOrWhiteSpace(Probe.Erntesatus) Then .Erntestatus = Probe.Erntesatus
                    ' Harvest dates use the fixed dd.MM.yyyy format, whatever the current culture
                    ' is.
                    If Probe.Erntebeginn.HasValue Then .Erntebeginn = Probe.Erntebeginn.Value.ToString("dd.MM.yyyy")
                    If Probe.ErnteEnde.HasValue Then .ErnteEnde = Probe.ErnteEnde.Value.ToString("dd.MM.yyyy")
                    ' Bio is sent only as "Ja" and only for farm type id 2; otherwise it stays
                    ' unset.
                    If DModell.AktuellerBetrieb.BetriebsTyp.Id = 2 Then .Bio = "Ja"

                    ' The database block is sent only when at least one database is chosen.
                    If Probe.HDE Or Probe.Chainfood Or Probe.QS Then
                        .Datenbank = New Global.ImExport.Valnonia.Auftrag.Datenbank
                        .Datenbank.Chainfood = Probe.Chainfood
                        .Datenbank.HDE = Probe.HDE
                        .Datenbank.QS = Probe.QS
                    End If

                    ' The QS and multi-method blocks are always sent with residue samples, even
                    ' when their values are empty or False.
                    .QS = New Global.ImExport.Valnonia.Auftrag.QS

                    .QS.QSProbenart = Probe.QSProbenart

                    .Untersuchungsspektrum = New Global.ImExport.Valnonia.Auftrag.Untersuchungsspektrum()
                    .Untersuchungsspektrum.Multimethode = New Global.ImExport.Valnonia.Auftrag.Multimethode()
                    .Untersuchungsspektrum.Multimethode.QSSpektrum = Probe.QSSpektrum
                    ' The special-method block is created when any listed option or the free text
                    ' is set.
                    If Probe.Blei Or Probe.Brix Or Probe.Bromid Or Probe.Cadmium Or Probe.ChloratPerchlorat Or Probe.Chlormequat Or
                        Probe.Dithianon Or Probe.Dithicarbamate Or Probe.Ethephon Or Probe.Glyphosat Or Probe.Kupfer Or Probe.Maleinsäure Or Probe.Nitrat Or
                        Probe.Phosphonsäure Or Not String.IsNullOrWhiteSpace(Probe.Sonstiges) Then
                        .Untersuchungsspektrum.Sondermethoden = New Global.ImExport.Valnonia.Auftrag.Sondermethode()
                        With .Untersuchungsspektrum.Sondermethoden
                            .Blei = Probe.Blei
                            .Brix = Probe.Brix
                            .Bromid = Probe.Bromid
                            .Cadmium = Probe.Cadmium
                            .ChloarPerchlorat = Probe.ChloratPerchlorat
                            .Chlormequat = Probe.Chlormequat
                            .Dithiocarbamate = Probe.Dithicarbamate
                            .Ethepon = Probe.Ethephon
                            .Glyphosat = Probe.Glyphosat
                            .Kupfer = Probe.Kupfer
                            .Maleinsaeurehydrazid = Probe.Maleinsäure
                            .Nitrat = Probe.Nitrat
                            .Phosphonsaeure = Probe.Phosphonsäure
                            If Not String.IsNullOrWhiteSpace(Probe.Sonstiges) Then
                                .Sonstiges = Probe.Sonstiges
                            End If
                        End With
                    End If

                End With
            Else
                ' A sample type other than soil or residue produces no log entry and no file, and
                ' it is not reported.
                Exit Sub
            End If


            Dim KLog As New KommunikationsLog(DModell.Grunddaten.KommunikationsLog)
            KLog.Datum = Now
            KLog.Schlag = probeSchlag
            KLog.Satz = probeSatz
            KLog.Betrieb = probeSchlag.Betrieb
            KLog.Gesendet = True
            ' Data holds the same indented JSON that is sent, while Datei keeps the ID without the
            ' ".json" ending.
            KLog.Data = JsonConvert.SerializeObject(Auftrag, Formatting.Indented)
            KLog.Datei = IdString

            ' The document type is chosen in order of priority: residue first, then Nmin together
            ' with analysis, then analysis alone. Everything else, meaning Nmin alone or a soil
            ' sample with neither option, gets the last id. For example, Nmin plus analysis picks
            ' element 34.
            If rueckstand Then
                KLog.DokumentTyp = DModell.Stammdaten.DokumentTyp.GetElement(39)
            ElseIf bodenprobe AndAlso analyse Then
                KLog.DokumentTyp = DModell.Stammdaten.DokumentTyp.GetElement(34)
            ElseIf analyse Then
                KLog.DokumentTyp = DModell.Stammdaten.DokumentTyp.GetElement(33)

            Else
                KLog.DokumentTyp = DModell.Stammdaten.DokumentTyp.GetElement(31)

            End If
            ' The entry receives its id before Speichern, so the queries it returns refer to that
            ' id.
            KLog.CreateNewId()

            ' With False as first argument, the returned queries are kept here and run later by
            ' ShowProbenwahl, together with those of the other samples.
            querys.AddRange(KLog.Speichern(False, True, Nothing))
            ' Storing the key here also marks this ID as used, so the next sample of the batch
            ' with the same field and date moves on to a higher ProbeNr.
            ProbenMap(IdString & ".json") = JsonConvert.SerializeObject(Auftrag, Formatting.Indented)

        End If

    End Sub
End Class
End Namespace
