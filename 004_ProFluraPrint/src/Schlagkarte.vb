' Builds a field record card as a PDF on top of MasterPDF. create walks either a list of fields or
' a list of sub-plots (Satz) and starts a new page for each one. On that page it writes the farm
' header, the field header (createSchlag) and the sub-plot header (createSatz), then one framed
' section per booking area enabled in the print scope, and optionally a fertilization balance. The
' methods share the inherited x/y drawing cursor, the current page and the shared LocalSatz.
' Nested BuchungsDetail objects add nutrient amounts to the NM/PM/KM and NW/PW/KW fields while
' they draw, and createBuchungsListe resets these fields before its sections run.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Text
Imports Datenmodel
Imports Datenmodel.Stuff
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts

''' <summary>
''' Every create… method reads and moves the inherited x/y cursor, so each one expects y to point
''' just below whatever was drawn last.
''' </summary>
Public Class Schlagkarte

    Inherits MasterPDF

    ''' <summary>
    ''' Print scope passed to create; all other methods read it without a null check, so create must
    ''' run before any of them.
    ''' </summary>
    Private Umfang As DruckUmfang

    ''' <summary>
    ''' Left edge of booking rows, 10 points inside the section frames that start at x = 45.
    ''' BuchungsDetail also passes it as the wrap width of the active-ingredient text.
    ''' </summary>
    Friend Const xStart2 As Integer = 55

    ''' <summary>
    ''' Mineral fertilizer totals for the current booking list: BuchungsDetail.draw adds content% /
    ''' 100 × GrundMenge for each line, e.g. 27 % N at 300 adds 81 to NM.
    ''' </summary>
    Private NM As Double = 0
    Private PM As Double = 0
    Private KM As Double = 0
    Private MgM As Double = 0

    ''' <summary>
    ''' Organic fertilizer totals, filled the same way but with content / 1000 × GrundMenge, e.g. N
    ''' 5 at GrundMenge 20 adds 0.1 to NW.
    ''' </summary>
    Private NW As Double = 0
    Private PW As Double = 0
    Private KW As Double = 0
    Private MgW As Double = 0

    ''' <summary>
    ''' Sub-plot being printed, set by create before createSatz and createBuchungsListe.
    ''' createBuchungsBereich and BuchungsDetail.draw read it for field-level bookings. Because it
    ''' is Shared, all Schlagkarte instances see the same value.
    ''' </summary>
    Private Shared LocalSatz As Datenmodel.GrundDaten.Saetze.Satz

    ''' <summary>
    ''' Fields that got plant-protection bookings printed while having no identification (no
    ''' geodata, no FLIK, no parcels). Each field is added once; callers read the list after create.
    ''' </summary>
    Public ErrorSchlagListe As New List(Of Datenmodel.GrundDaten.Schlaege.Schlag)
    ''' <summary>
    ''' Filled by createSchlag, which runs again after every page break, so a field can appear here
    ''' several times; only Contains is used on it.
    ''' </summary>
    Private SchlagOhneKennzichnung As New List(Of Datenmodel.GrundDaten.Schlaege.Schlag)

    ''' <summary>
    ''' Number of displayed machines in the booking now being drawn. Machine names are drawn as one
    ''' multi-line string, so this count decides how far y moves past the extra lines.
    ''' </summary>
    Private MaschinenZahl As Integer

    ''' <summary>
    ''' Only the file name is taken here; document title, colour mode and content come later from
    ''' create.
    ''' </summary>
    Public Sub New(Dateiname As String)
        init(Dateiname, False)
    End Sub

    ''' <summary>
    ''' Once set, this stays set until the next page of create begins. The parcel box is therefore
    ''' printed once per field page and is never repeated after a page break.
    ''' </summary>
    Private FlurstueckeAusgegeben As Boolean

    ''' <summary>
    ''' Field mode runs when Schlagliste is set: one page per field, with all of its sub-plots
    ''' following one another on that page, or one field-level pass when SatzListe is Nothing.
    ''' Otherwise Satzliste is used without a null check, and each sub-plot gets its own page with
    ''' its field header. Field and year notes appear only in field mode. The result is whatever
    ''' speichern returns.
    ''' </summary>
    Public Function create(Umfang As DruckUmfang) As String

        Me.Umfang = Umfang

        document.Info.Title = Umfang.Titel
        ' Must be set before any booking is drawn, because the BuchungsDetail constructor reads
        ' BlackWhite to replace the area brushes.
        Me.BlackWhite = Umfang.BlackWhite

        If Not Umfang.Schlagliste Is Nothing Then

            For Each Schlag In Umfang.Schlagliste

                Me.createPage()
                Me.createBetrieb(Schlag.Betrieb)
                ' Reset before createSchlag so the parcel box appears on the first page of this
                ' field.
                FlurstueckeAusgegeben = False
                Me.createSchlag(Schlag)

                ' Cleared so field-level bookings of this field never take the area of the
                ' previous field's last sub-plot.
                LocalSatz = Nothing
                If Schlag.SatzListe Is Nothing Then

                    ' With no sub-plots, createSatz prints only the harvest-date line and spacing.
                    ' createBuchungsListe gets Nothing, so the Satz filter in
                    ' createBuchungsBereich lets every assignment of the field through.
                    Me.createSatz(Schlag, Nothing)
                    Me.createBuchungsListe(Schlag, Nothing)

                Else

                    ' Sub-plots are not put on new pages; a page break happens only when a section
                    ' overflows inside createBuchungsBereich or createDuengebedarf.
                    For Each Satz In Schlag.SatzListe

                        LocalSatz = Satz
                        Me.createSatz(Schlag, Satz)
                        Me.createBuchungsListe(Schlag, Satz)

                    Next

                End If

                ' Notes are drawn once per field, after all of its sub-plots.
                If Schlag.BeschreibungDrucken Then _
                    Me.drawWidgetKommentar(Schlag.Beschreibung, "Schlaginformationen")

                If Schlag.KommentarDrucken Then _
                    Me.drawWidgetKommentar(Schlag.Kommentar, "Jahresspezifische Notizen")

            Next

        Else

            For Each Satz In Umfang.Satzliste

                ' Set before the headers so that field-level bookings printed under this sub-plot
                ' use its area.
                LocalSatz = Satz

                Me.createPage()
                Me.createBetrieb(Satz.Schlag.Betrieb)
                FlurstueckeAusgegeben = False
                Me.createSchlag(Satz.Schlag)
                Me.createSatz(Satz.Schlag, Satz)
                Me.createBuchungsListe(Satz.Schlag, Satz)
            Next

        End If

        Return Me.speichern

    End Function

    ''' <summary>
    ''' Resets the N/P/K totals, then draws the enabled areas in a fixed order, which is also their
    ''' order on the page. The balance comes last because it runs after the mineral and organic
    ''' sections have filled the totals.
    ''' </summary>
    Private Sub createBuchungsListe(Schlag As Datenmodel.GrundDaten.Schlaege.Schlag, Satz As Datenmodel.GrundDaten.Saetze.Satz)

        Me.NM = 0
        Me.PM = 0
        Me.KM = 0

        Me.NW = 0
        Me.PW = 0
        Me.KW = 0

        If Me.Umfang.MM Then
            Me.createBuchungsBereich(Schlag, Satz, Datenmodel.Buchen.BuchungsBereich.Mechanisch)
        End If

        If Me.Umfang.BE Then
            Me.createBuchungsBereich(Schlag, Satz, Datenmodel.Buchen.BuchungsBereich.Bestellung)
        End If

        If Me.Umfang.PS Then
            Me.createBuchungsBereich(Schlag, Satz, Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz)
        End If

        If Me.Umfang.MD Then
            Me.createBuchungsBereich(Schlag, Satz, Datenmodel.Buchen.BuchungsBereich.Mineraldüngung)
        End If

        If Me.Umfang.WD Then
            Me.createBuchungsBereich(Schlag, Satz, Datenmodel.Buchen.BuchungsBereich.Wirtschaftsdünger)
        End If

        If Me.Umfang.WA Then
            Me.createBuchungsBereich(Schlag, Satz, Datenmodel.Buchen.BuchungsBereich.Wassergabe)
        End If

        If Me.Umfang.ER Then
            Me.createBuchungsBereich(Schlag, Satz, Datenmodel.Buchen.BuchungsBereich.Ernte)
        End If

        If Me.Umfang.KO Then
            Me.createBuchungsBereich(Schlag, Satz, Datenmodel.Buchen.BuchungsBereich.Kontrolle)
        End If

        If Me.Umfang.Weide Then
            Me.createBuchungsBereich(Schlag, Satz, Datenmodel.Buchen.BuchungsBereich.Weide)
        End If

        ' Only runs after all area sections above, whether or not they printed anything.
        If Umfang.DungSumme Then
            Me.createDuengebedarf(Schlag, Satz)
        End If

    End Sub

    ''' <summary>
    ''' Takes the fertilization data from the sub-plot, or from the field when there is none. It
    ''' estimates the block height first to decide on a page break, then draws the rows and finally
    ''' a frame around them. Example: with supply rows enabled and grazing present, the estimate
    ''' starts at 98 + 20 + 10 = 128.
    ''' </summary>
    Private Sub createDuengebedarf(Schlag As Datenmodel.GrundDaten.Schlaege.Schlag, Satz As Datenmodel.GrundDaten.Saetze.Satz)

        Dim Bedarf As Datenmodel.GrundDaten.DuengeInformationen = If(Satz Is Nothing, Schlag.DuengeInfo, Satz.DuengeInfo)

        Dim height As Integer = 98 + If(Me.Umfang.Versorgung, 20, 0)

        If Bedarf.HatBeweidung Then
            height += 10
        End If

        ' After a page break the field and sub-plot headers are repeated, so the continued page
        ' can still be identified.
        If Me.createPageWennNoetig(y + height) Then
            Me.createSchlag(Schlag)
            Me.createSatz(Schlag, Satz)
        End If

        x = xStart
        drawString("Düngesaldierung", x, y, H3)
        y += 18

        ' Top edge of the frame drawn at the end; the title above stays outside it.
        Dim yStart As Integer = y

        x = xStart2

        y += 7

        Me.NM = CDbl(Stuff.round(Me.NM, 2))
        Me.PM = CDbl(Stuff.round(Me.PM, 2))
        Me.KM = CDbl(Stuff.round(Me.KM, 2))

        Me.NW = CDbl(Stuff.round(Me.NW, 2))
        Me.PW = CDbl(Stuff.round(Me.PW, 2))
        Me.KW = CDbl(Stuff.round(Me.KW, 2))

        ' Column headings at fixed offsets from xStart2. The rows below fill the same five value
        ' columns, in the order total N, effective N, P, K, Mg.
        drawString("N", x + 165, y, True, H3)
        drawString("gesamt", x + 165, y + 5, F3)

        drawString("N", x + 235, y, True, H3)
        drawString("wirksam", x + 235, y + 5, F3)

        ' The small "2" and "5" are drawn in the smaller font just under the heading, to show the
        ' oxide formulas as subscripts.
        drawString("P O", x + 315, y, True, H3)
        drawString("2       5", x + 317, y + 5, True, F3)

        drawString("K O", x + 385, y, True, H3)
        drawString("2", x + 380, y + 5, True, F3)

        drawString("MgO", x + 455, y, True, H3)

        'daten

        y += Me.F1.Height

        ' The second argument picks the column slot; 1 holds the row label and 2 to 6 follow the
        ' headings above. Values are rounded to whole numbers with Stuff.round.
        printDuengebedarf("Zufuhr Handeldünger:", 1)

        printDuengebedarf(Stuff.round(Bedarf.MdN, 0), 2)
        printDuengebedarf(Stuff.round(Bedarf.MdNwirk, 0), 3)
        printDuengebedarf(Stuff.round(Bedarf.MdP, 0), 4)
        printDuengebedarf(Stuff.round(Bedarf.MdK, 0), 5)
        printDuengebedarf(Stuff.round(Bedarf.MdMg, 0), 6)

        y += Me.F1.Height

        'daten

        printDuengebedarf("Zufuhr Wirtschaftsdünger:", 1)

        printDuengebedarf(Stuff.round(Bedarf.WdNges, 0), 2)
        printDuengebedarf(Stuff.round(Bedarf.WdNver, 0), 3)
        printDuengebedarf(Stuff.round(Bedarf.WdP, 0), 4)
        printDuengebedarf(Stuff.round(Bedarf.WdK, 0), 5)
        printDuengebedarf(Stuff.round(Bedarf.WdMg, 0), 6)

        y += Me.F1.Height

        'daten

        If Bedarf.HatBeweidung Then

            ' The grazing row appears only when HatBeweidung is set, but the sum row below always
            ' adds the grazing values.
            printDuengebedarf("Zufuhr Beweidung:", 1)

            printDuengebedarf(Stuff.round(Bedarf.WeideNges, 0), 2)
            printDuengebedarf(Stuff.round(Bedarf.WeideNver, 0), 3)
            printDuengebedarf(Stuff.round(Bedarf.WeideP, 0), 4)
            printDuengebedarf(Stuff.round(Bedarf.WeideK, 0), 5)
            printDuengebedarf(Stuff.round(Bedarf.WeideMg, 0), 6)

            y += Me.F1.Height

            ' Enlarges the final frame for the grazing row, on top of the 10 points reserved
            ' before the page check.
            height += Me.F1.Height

        End If

        'Summe

        printDuengebedarf("Summe Zufuhr Düngung:", 1)

        ' Example: MdN 54 + WdNges 80 + WeideNges 0 gives 134 in the total-N column.
        printDuengebedarf(Stuff.round(Bedarf.MdN + Bedarf.WdNges + Bedarf.WeideNges, 0), 2)
        printDuengebedarf(Stuff.round(Bedarf.MdNwirk + Bedarf.WdNver + Bedarf.WeideNver, 0), 3)
        printDuengebedarf(Stuff.round(Bedarf.MdP + Bedarf.WdP + Bedarf.WeideP, 0), 4)
        printDuengebedarf(Stuff.round(Bedarf.MdK + Bedarf.WdK + Bedarf.WeideK, 0), 5)
        printDuengebedarf(Stuff.round(Bedarf.MdMg + Bedarf.WdMg + Bedarf.WeideMg, 0), 6)

        y += Me.F1.Height + 5

        'Bedarf

        printDuengebedarf("Düngebedarf" & If(Me.DModell.AktuelleSettings.AbfuhrAnstattEnzug, " (Abfuhr):", ":"), 1)

        If Not Bedarf.BedarfsWert Is Nothing Then _
            printDuengebedarf(Bedarf.BedarfsWert.Datum, 2)

        ' The null-conditional passes Nothing when there is no BedarfsWert, so that cell stays
        ' empty instead of failing.
        printDuengebedarf(Bedarf.BedarfsWert?.NBedarf, 3)
        printDuengebedarf(Bedarf.PBedarf, 4)
        printDuengebedarf(Bedarf.KBedarf, 5)
        printDuengebedarf(Bedarf.MgBedarf, 6)

        y += Me.F1.Height


        ' Balances skip slot 2, so the N balance sits under the effective-N column.
        printDuengebedarf("Saldo (Orientierungswerte):", 1)
        printDuengebedarf(Bedarf.SaldoN.ToString, 3) '+3 da es sich um die positionen vom original dokument handelt!
        printDuengebedarf(Bedarf.SaldoP.ToString, 4)
        printDuengebedarf(Bedarf.SaldoK.ToString, 5)
        printDuengebedarf(Bedarf.SaldoMg.ToString, 6)


        ' Supply block: a separator line, an Nmin row when one exists and a soil test row. Each
        ' shown row enlarges the frame through height.
        If Me.Umfang.Versorgung Then

            y += Me.F1.Height + 3
            height += Me.F1.Height

            gfx.DrawLine(penBlack, x - 5, y, page.Width.Point - 20 - 5, y)
            y += 3

            printDuengebedarf("Versorgung", 1)

            If Not Schlag.AktuellerNmin Is Nothing Then

                drawString("Nmin:", x + 50, y)
                printDuengebedarf(Schlag.AktuellerNmin.Datum, 2)
                printDuengebedarf(Schlag.AktuellerNmin.NminWert, 3)

                y += Me.F1.Height
                height += Me.F1.Height

            Else
                ' Without an Nmin value nothing is printed; the field name only goes to debug
                ' output.
                Debug.WriteLine($"Kein Nmin: {Schlag.Name}")
            End If

            Dim aktuelleBUwerte = Schlag.BUwerte

            If Not aktuelleBUwerte Is Nothing Then

                drawString("Bodenuntersuchung:", x + 50, y)

                printDuengebedarf(aktuelleBUwerte.Datum, 2)
                ' These overloads take a class name and a value; pH has no class, so an empty
                ' string is passed.
                printDuengebedarf("", aktuelleBUwerte.phWert, 3)
                printDuengebedarf(aktuelleBUwerte.PKlasse.Name, aktuelleBUwerte.PGehalt, 4)
                printDuengebedarf(aktuelleBUwerte.KKlasse.Name, aktuelleBUwerte.KGehalt, 5)
                printDuengebedarf(aktuelleBUwerte.MgKlasse.Name, aktuelleBUwerte.MgGehalt, 6)


            End If

            ' Moves the cursor down 10 while shrinking the frame by 10, so the gap ends up outside
            ' the frame.
            y += 10
            height -= 10

        End If

        ' Width is page width minus the 45-point left and 20-point right margins, e.g. 530 on a
        ' 595-point wide page. Height is the running estimate minus 20.
        gfx.DrawRoundedRectangle(penBlack, New XRect(45, yStart, page.Width.Point - 45 - 20, height - 20), New XSize(5, 5))
        y += 30

    End Sub

    ''' <summary>
    ''' The section is drawn content first: 43 points are left free at the top, the bookings are
    ''' drawn, and at the end y jumps back so createBuchungsBereichHeader can draw title, column
    ''' headings and frame into the gap. An overflow closes the current frame the same way and
    ''' continues on a new page.
    ''' </summary>
    Private Sub createBuchungsBereich(schlag As Datenmodel.GrundDaten.Schlaege.Schlag, Satz As Datenmodel.GrundDaten.Saetze.Satz, bereich As Datenmodel.Buchen.BuchungsBereich)

        x = xStart2
        Dim yStart As Integer = y
        y += 43

        Dim Zuordnungen As New List(Of Datenmodel.Buchen.BuchungsZuordnung)
        ' Collects assignments of this area that are not deleted and whose collective booking is
        ' not deleted and is booked.
        For Each Z In schlag.BuchungsZuordnungen.DataCollection
            'Daten einsammeln
            If Not Satz Is Nothing AndAlso Not Z.Satz Is Nothing AndAlso Not Z.Satz.Id = Satz.Id Then _
                Continue For

            If Z.Sammelbuchung.Bereich <> bereich Then _
                Continue For

            If Z.geloescht Then _
                Continue For

            If Z.Sammelbuchung.geloescht Then _
                Continue For

            ' Only booked collective bookings are printed.
            If Z.Sammelbuchung.Status <> Datenmodel.Buchen.BuchungsStatus.Gebucht Then _
                Continue For

            Zuordnungen.Add(Z)
        Next

        ' Sorted by date ascending; List.Sort is not stable, so the order of same-date assignments
        ' is not fixed.
        Zuordnungen.Sort(Function(a, b) a.Datum.CompareTo(b.Datum))

        For Each Z In Zuordnungen

            Me.x = xStart2 'x Achse auf default stellen

            ' height is the inherited field, reused here as the size estimate for this one booking
            ' before anything is drawn.
            height = 0

            Dim BuchungsDetailListe As New List(Of BuchungsDetail)

            ' These are the areas whose Select Case below can draw a worker line, so one H3 line
            ' is reserved for it.
            If bereich = Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz Or bereich = Datenmodel.Buchen.BuchungsBereich.Mineraldüngung Or bereich = Datenmodel.Buchen.BuchungsBereich.Wirtschaftsdünger Or bereich = Datenmodel.Buchen.BuchungsBereich.Kontrolle Then
                height += H3.Height 'für PSSumme
            End If

            If bereich = Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz Then
                height += Me.H3.Height 'Für PSGrund
            End If

            ' A non-empty comment reserves one line of F1 height.
            If Not Z.Sammelbuchung.Kommentar Is Nothing Then
                If Z.Sammelbuchung.Kommentar <> "" Then
                    height += F1.Height
                End If
            End If

            For Each D In Z.Sammelbuchung.Details

                If Not D.Anzeigen Then Continue For

                ' Plant-protection details with quantity 0 are left out of both the estimate and
                ' the output.
                If D.Menge = 0 AndAlso Z.Sammelbuchung.Bereich = Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz Then Continue For

                ' The constructor builds all texts and measures texthoehe, so the block can be
                ' measured before it is drawn; details measuring 0 are dropped.
                Dim DS As New BuchungsDetail(Z, D, Me)

                height += DS.texthoehe

                'hier überprüfung ob DS angelegt werden darf
                If DS.texthoehe > 0 Then

                    BuchungsDetailListe.Add(DS)

                End If

            Next

            If BuchungsDetailListe.Count > 0 Then
                height += H3.Height + 2
            End If

            'nach Berechnung der Höhe von Kopf und Detailliste überprüfen ob es noch auf die Seite passt wenn nicht seite wechseln

            If y + height > page.Height.Point - 40 Then

                'vorhandenen Rahmen beenden
                height = y - yStart
                y = yStart

                'gibt es mindestens einen eintrage wird der Rahmen gezeichnet
                If height > 50 Then
                    createBuchungsBereichHeader(bereich, height)
                End If

                'Neue Seite beginnen
                createPage()
                createSchlag(schlag)
                createSatz(schlag, Satz)

                'Start Parameter setzen
                x = xStart2
                yStart = y
                y += 43

            End If

            'Trennlinie
            gfx.DrawLine(penBlack, x - 5, y, page.Width.Point - 20 - 5, y)
            y += 5

            'Kopfdaten
            drawDatum(Z.Datum, Z.Sammelbuchung.Bereich = Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz, x, y)
            ' Field-level assignments printed under a sub-plot show that sub-plot's area. Example:
            ' Einsatzflaeche 10 and LocalSatz.Flaeche 2.5 prints "2.5 ha". Otherwise the
            ' assignment's own area is used, rounded to 3 decimals.
            drawString(Stuff.round(If(Z.Satz IsNot Nothing OrElse Schlagkarte.LocalSatz Is Nothing, Z.Einsatzflaeche, Schlagkarte.LocalSatz.Flaeche), 3) & " ha", x + 100, y, True) 'flaeche
            If bereich <> Datenmodel.Buchen.BuchungsBereich.Weide Then
                drawString(Stuff.round(Z.RealDauer, 3) & " h", x + 130, y, True) 'Stunden
            End If
            If Not Z.Satz Is Nothing Then
                drawString(Z.Satz.Name, x + 240, y, True) 'Satz
            End If
            drawString(Z.Sammelbuchung.Taetigkeit?.Name, x + 360, y, True) 'Tätigkeit
            Me.MaschinenZahl = 0
            ' One line per displayed machine ("maker name" or just the name). The Length check
            ' adds a line break before every machine except the first.
            Dim tslbuilder As New StringBuilder
            If Not Z.Sammelbuchung.MaschinenKombi Is Nothing Then
                For Each M In Z.Sammelbuchung.MaschinenKombi.MaschinenEinsatzListe
                    If Not M.Maschine Is Nothing Then
                        If M.Anzeigen Then
                            If tslbuilder.Length Then tslbuilder.AppendLine
                            If Not String.IsNullOrWhiteSpace(M.Maschine.Hersteller) Then
                                tslbuilder.AppendFormat("{0} ", M.Maschine.Hersteller)
                            End If
                            tslbuilder.Append(M.Maschine.Name)
                            MaschinenZahl += 1
                        End If
                    End If

                Next
            End If
            Dim tsl = tslbuilder.ToString
            drawString(tsl, x + 490, y, True) 'Kombi
            ' The catch-crop marker takes precedence; a BBCH code of "00" is not printed.
            If Z.ZuZwischenfrucht Then
                drawString("(ZF)", x + 515, y, True)
            ElseIf Z.Sammelbuchung.EC <> "00" Then
                drawString(Z.Sammelbuchung.EC, x + 515, y, True) 'BBCH
            End If

            y += 12

            ' Sub-lines (worker, nozzle set, comment) are indented 10 points from the booking row.
            x += 10

            Select Case bereich

                ' The booking row and the worker line cover the first two machine lines, so y
                ' moves on for each machine beyond two. Without a worker, it moves for each
                ' machine beyond one. Example: 4 machines with a worker add H3 for the worker plus
                ' 2 × H3.
                Case Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz, Datenmodel.Buchen.BuchungsBereich.Mineraldüngung, Datenmodel.Buchen.BuchungsBereich.Wirtschaftsdünger, Datenmodel.Buchen.BuchungsBereich.Kontrolle

                    If Not Z.Sammelbuchung.Mitarbeiter Is Nothing Then

                        drawString("Mitarbeiter:")

                        Me.drawString(Z.Sammelbuchung.Mitarbeiter.Name, x + 43, y, Me.H3)
                        y += Me.H3.Height

                        If Me.MaschinenZahl > 2 Then

                            y += Me.H3.Height * (Me.MaschinenZahl - 2)

                        End If

                        ' Water note only with the WasserFuehrung setting, plant protection and a
                        ' sub-plot. Ids 1 and 12 also get the wet/dry state of this assignment.
                        If Me.DModell.AktuelleSettings.WasserFuehrung AndAlso bereich = Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz AndAlso Not Z.Satz Is Nothing Then

                            If Z.Satz.Wasserfuehrung IsNot Nothing AndAlso Z.Satz.Wasserfuehrung.Id > 0 Then

                                Dim Hinweis As String = Z.Satz.Wasserfuehrung.Name

                                If Z.Satz.Wasserfuehrung.Id = 1 Or Z.Satz.Wasserfuehrung.Id = 12 Then

                                    Hinweis &= ": " & If(Z.Wasserfuehrend, "Wasser vorhanden", "trocken")

                                End If

                                drawString(Hinweis, x + 505, y - 2, 200, True)
                                y += H3.Height

                            End If

                        End If

                    Else

                        If MaschinenZahl > 1 Then

                            y += Me.H3.Height * (Me.MaschinenZahl - 1)

                        End If

                    End If

                Case Else

                    If MaschinenZahl > 1 Then

                        y += Me.H3.Height * (Me.MaschinenZahl - 1)

                    End If

            End Select

            If bereich = Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz Then

                ' Marks fields without identification that still have printed plant-protection
                ' bookings; Contains keeps each field once in the list.
                If SchlagOhneKennzichnung.Contains(schlag) Then

                    If Not ErrorSchlagListe.Contains(schlag) Then
                        ErrorSchlagListe.Add(schlag)
                    End If

                End If

            End If

            ' Looks up the nozzle Guid of each spray-frame detail in the nozzle lists of the
            ' non-deleted machines of the combination. The last match found is printed.
            If bereich = Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz Then

                Dim Duesenname As String = ""

                For Each DS In BuchungsDetailListe

                    If TypeOf DS.detail Is Datenmodel.Buchen.PSRahmenDetail Then

                        Dim PSRD = CType(DS.detail, Datenmodel.Buchen.PSRahmenDetail)

                        If Not PSRD.Duesen = Guid.Empty AndAlso Not Z.Sammelbuchung.MaschinenKombi Is Nothing Then

                            For Each M In Z.Sammelbuchung.MaschinenKombi.MaschinenEinsatzListe

                                If M.Maschine Is Nothing OrElse (M.Maschine.geloescht = True Or M.Maschine.DuesenListe Is Nothing) Then Continue For
                                For Each D In M.Maschine.DuesenListe

                                    If D.Id = PSRD.Duesen Then
                                        Duesenname = D.Name
                                    End If

                                Next

                            Next

                        End If

                    End If

                Next

                If Duesenname <> "" Then

                    drawString("Düsensatz: ")
                    Me.drawString(Duesenname, x + 43, y, Me.H3)
                    y += Me.H3.Height

                End If

            End If

            If Not String.IsNullOrWhiteSpace(Z.Sammelbuchung.Kommentar) Then

                drawString("Kommentar:")
                ' drawString returns the height of the wrapped comment, and y moves on by that
                ' amount. Wrap width runs to 20 points before the right edge.
                y += drawString(Z.Sammelbuchung.Kommentar, x + 45, y, CInt(page.Width.Point) - x - 50 - 20)

            End If

            ' Detail rows start 10 points right of xStart2.
            x = 65

            ' Details malen

            If BuchungsDetailListe.Count > 0 AndAlso Not bereich = Datenmodel.Buchen.BuchungsBereich.Weide Then
                createBuchungsDetailHeader(Z, Me)


            End If

            For Each Detail In BuchungsDetailListe
                ' Crop category key and booking year are passed through to Nwirksam for organic
                ' fertilizers; either key may be Nothing.
                Detail.draw(schlag.Hauptkultur?.Kulturgruppe?.KulturKategorie?.Key, Z.Datum.Year)
            Next

            y += 3

        Next

        ' Measures the finished section and jumps back to its top. The header then adds 18 + 7 +
        ' height, so y ends 25 points below the content. Example: yStart 100 and content ending at
        ' 300 give height 200 and a final y of 325.
        height = y - yStart

        y = yStart

        If height > 50 Then
            createBuchungsBereichHeader(bereich, height)
        End If

    End Sub

    ''' <summary>
    ''' Draws into the 43 points left free by createBuchungsBereich: the title at x 45, the frame
    ''' starting 18 points lower with height − 10, and the column headings 7 points inside. Then y
    ''' jumps by height past the content.
    ''' </summary>
    Private Sub createBuchungsBereichHeader(bereich As Datenmodel.Buchen.BuchungsBereich, height As Integer)

        x = xStart2

        Dim bereichTitel As String = ""

        Select Case bereich

            Case Datenmodel.Buchen.BuchungsBereich.Mechanisch
                bereichTitel = "Mechanische Maßnahmen"
            Case Datenmodel.Buchen.BuchungsBereich.Bestellung
                bereichTitel = "Bestellungen"
            Case Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz
                bereichTitel = "Pflanzenschutz"
            Case Datenmodel.Buchen.BuchungsBereich.Mineraldüngung
                bereichTitel = "Mineraldünger"
            Case Datenmodel.Buchen.BuchungsBereich.Wirtschaftsdünger
                bereichTitel = "Wirtschaftsdünger"
            Case Datenmodel.Buchen.BuchungsBereich.Wassergabe
                bereichTitel = "Bewässerungen"
            Case Datenmodel.Buchen.BuchungsBereich.Ernte
                bereichTitel = "Ernten"
            Case Datenmodel.Buchen.BuchungsBereich.Kontrolle
                bereichTitel = "Kontrollen"
            Case Datenmodel.Buchen.BuchungsBereich.Weide
                bereichTitel = "Beweidungen"

        End Select

        drawString(bereichTitel, 45, y, H3)
        y += 18
        ' getPen gives each area its own frame pen.
        gfx.DrawRoundedRectangle(getPen(bereich), New XRect(45, y, page.Width.Point - 45 - 20, height - 10), New XSize(5, 5))

        'Kopf

        y += 7
        drawString("Datum", x, y, H3)
        drawString("Fläche", x + 100, y, True, H3)
        drawString("Dauer", x + 130, y, True, H3)
        ' The Satz heading depends only on the OGS program setting, while rows print a sub-plot
        ' name whenever an assignment has one.
        If Me.DModell.ProgrammConfig.OGS Then
            drawString("Satz", x + 240, y, True, H3)
        End If
        drawString("Tätigkeit", x + 360, y, True, H3)
        If Not bereich = Datenmodel.Buchen.BuchungsBereich.Weide Then
            drawString("Maschinen", x + 490, y, True, H3)
        End If
        If bereich <> Datenmodel.Buchen.BuchungsBereich.Bestellung Then
            If Not bereich = Datenmodel.Buchen.BuchungsBereich.Weide Then
                drawString("BBCH", x + 515, y, True, H3)
            End If
        End If

        y += height

    End Sub

    ''' <summary>
    ''' Shared and given a MasterPDF, so other documents can use it; it reads and advances that
    ''' pdf's cursor. The plant-protection headings appear only if a displayed detail of the booking
    ''' is plant protection.
    ''' </summary>
    Shared Sub createBuchungsDetailHeader(zuordnung As Datenmodel.Buchen.BuchungsZuordnung, pdf As MasterPDF)

        Dim x As Integer = pdf.x
        Dim y As Integer = pdf.y

        Dim hatPflanzenschutz = False
        For Each de In zuordnung.Sammelbuchung.Details
            If de.Anzeigen AndAlso de.Bereich = Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz Then
                hatPflanzenschutz = True
            End If
        Next


        pdf.drawString("Menge", x + 200, y, True, pdf.H3)
        pdf.drawString("Gesamtmenge", x + 255, y, True, pdf.H3)

        If hatPflanzenschutz Then
            pdf.drawString("Wartezeit", x + 295, y, True, pdf.H3)
            pdf.drawString("Auflagen", x + 330, y, True, pdf.H3)
            pdf.drawString("Wirkstoffe", x + 390, y, True, pdf.H3)
            pdf.drawString("Indikationen", x + 505, y, True, pdf.H3)
        End If

        pdf.y += pdf.H3.Height + 2

    End Sub

    ''' <summary>
    ''' Prints name, number and area (4 decimals) with the harvest year on the right. One
    ''' identification line follows, in this order: coordinates, FLIK, parcels flag, "Keine
    ''' Kennzeichnung". Then come the outline thumbnail, the crop rows and, once per field pass, the
    ''' parcel box. A field without a name prints an error and stops.
    ''' </summary>
    Private Sub createSchlag(schlag As Datenmodel.GrundDaten.Schlaege.Schlag)

        x = 45

        Dim Flurstücke_Ohne_zeichnung As Boolean

        If schlag?.Name Is Nothing Then
            drawError("Schlag nicht gefunden")
            Exit Sub
        End If

        drawString(schlag.SchlagNr.ToString & " " & schlag.Name & "                   " & Math.Round(schlag.Flaeche, 4).ToString & " ha", H2)

        drawString("Erntejahr: " & schlag.Erntejahr.ToString, CInt(page.Width.Point - 20 - 65), y, H2)

        If Not schlag.GeoDaten Is Nothing Then

            ' Latitude is the inner point's Y, longitude its X, both with 5 decimals.
            drawString($"N {schlag.GeoDaten.InnerPunkt.Y.ToString("0.00000")}; E {schlag.GeoDaten.InnerPunkt.X.ToString("0.00000")}", 45, y + 10, F2)

        ElseIf Not String.IsNullOrWhiteSpace(schlag.FLIK) Then

            drawString($"FLIK: {schlag.FLIK}", 45, y + 10, F2)

        ElseIf schlag.FlurstueckZuordnungen IsNot Nothing AndAlso schlag.FlurstueckZuordnungen?.Count > 0 Then

            ' When parcels are the only identification, the parcel box is printed even if the
            ' scope does not ask for it.
            Flurstücke_Ohne_zeichnung = True

        Else

            drawString("Keine Kennzeichnung", 45, y + 10)
            Me.SchlagOhneKennzichnung.Add(schlag)

        End If

        Zeichung:

        If Not schlag.GeoDaten Is Nothing Then

            ' The outline is filled into a 250×250 bitmap (points outside it are clipped). It is
            ' saved as PNG and placed 50×50 points, 200 points left of the right page edge.
            Dim pts As New List(Of System.Drawing.PointF)

            For Each pt In schlag.GeoDaten.ToolTipPolygon
                pts.Add(New System.Drawing.PointF(pt.X, pt.Y))
            Next

            Dim img As New Bitmap(250, 250)
            Dim g = Graphics.FromImage(img)
            g.FillPolygon(Brushes.LightGray, pts.ToArray(), FillMode.Alternate)

            Dim ms As New System.IO.MemoryStream()
            img.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
            Dim GeoImage = XImage.FromStream(ms)
            gfx.DrawImage(GeoImage, page.Width.Point - 200, y, 50, 50)
            g.Dispose()
            img.Dispose()
            ms.Dispose()

        End If

        y += 26

        Dim yStart As Integer

        yStart = y
        drawStringPushY("Hauptfrucht:")
        drawStringPushY("Vorfrucht:")
        drawStringPushY("Vor Vorfrucht:")
        y = yStart


        Dim xStart As Integer

        x += 60

        xStart = x


        drawStringPushX(If(schlag?.Hauptkultur?.Name Is Nothing, "", schlag.Hauptkultur.Name), H3)

        drawStringPushX(If(schlag.StrohBergen, " + Stroh", " "))

        ' The plant-protection code is skipped for container crops and when the crop group has
        ' none.
        If Not schlag?.Hauptkultur?.Kulturgruppe?.PSCode Is Nothing AndAlso Not schlag.Hauptkultur.IstContainer Then
            drawStringPushY($" {schlag.Hauptkultur.Kulturgruppe.PSCode}")
        Else
            drawStringPushY(" ") ' sonst ist die Betrachtung worin sich die Kulturen unterscheiden nicht möglich, nur so sieht man das Einroggen bei KF
        End If


        x = xStart

        drawStringPushY(If(schlag?.Vorkultur?.Name Is Nothing, "", schlag.Vorkultur.Name))
        drawStringPushY(If(schlag?.VorVorkultur?.Name Is Nothing, "", schlag.VorVorkultur.Name))


        'Flurstücke


        If (Umfang.Flurstuecke OrElse Flurstücke_Ohne_zeichnung) AndAlso Not schlag.FlurstueckZuordnungen Is Nothing AndAlso schlag.FlurstueckZuordnungen?.Count > 0 AndAlso Not FlurstueckeAusgegeben Then

            FlurstueckeAusgegeben = True

            x = 45

            y += 6

            Me.drawString("Flurstücke", x, y, Me.H3)

            y += 12

            Dim yStart1 = y

            y += 6


            x += 10

            Dim z = 1

            Dim FS As Boolean

            ' Parcels are comma-separated and hidden ones skipped. When the next item plus ", "
            ' would pass page width − 75, the text wraps to xStart2 and z counts lines. The frame
            ' is z × F1 height + 10 tall, e.g. 3 lines of 10 give 40.
            For Each Flurstück In schlag.FlurstueckZuordnungen

                If Not Flurstück.Anzeigen Then
                    Continue For
                End If

                ' FS turns true after the first printed parcel, so only later items get a leading
                ' comma.
                If FS Then

                    Me.drawStringPushX(", ")

                End If

                FS = True


                Dim Fluri = Flurstück.Flurstueck.ToString
                Dim FluriL = Me.getTextlaenge(Fluri & ", ")

                If FluriL + x > page.Width.Point - 45 - 20 - 10 Then

                    x = xStart2
                    y += Me.F1.Height
                    z += 1

                End If

                Me.drawStringPushX(Fluri)

            Next


            Me.gfx.DrawRoundedRectangle(Me.penBlack, New XRect(45, yStart1, page.Width.Point - 45 - 20, z * Me.F1.Height + 10), New XSize(5, 5))
            y += 18

        Else
            y += 12

        End If

    End Sub

    ''' <summary>
    ''' Prints the sub-plot title (with KW), its coordinates, a thumbnail of the field outline with
    ''' the sub-plot area in red, the harvest-date line and the area and crop rows. With Satz
    ''' Nothing only the harvest line and spacing remain.
    ''' </summary>
    Private Sub createSatz(schlag As Datenmodel.GrundDaten.Schlaege.Schlag, Satz As Datenmodel.GrundDaten.Saetze.Satz)

        x = xStart

        Dim txtKW As String = ""

        If Not Satz?.KW Is Nothing Then

            ' Category "G" gives e.g. "Satz: A, KW: 12", any other category "Satz: A - 12".
            txtKW = If(Satz.Kultur.Kulturgruppe.KulturKategorie.Key = "G", ", KW: ", " - ") & Satz.KW

        End If

        If Not Satz?.Name Is Nothing Then

            drawStringPushY("Satz: " & Satz.Name & txtKW, H2)

        End If

        'es ist möglich das beim schlag kein geodatensatz ist, aber ein satz der einen geodatensatz hat
        'die schlagGeoDaten werden dann nicht gedruck und die satz Daten schon
        'und da geh ich hier davon aus das die geodaten nur geometrie ohne sachdaten="Virtuelle Geometrien" keine daten hat
        'und wenn sie welche hat das diese die selben sind wie die vom schlag
        '
        'die geodaten sind in geodaten detail jeweils für nicht sich gegenseitig überschneidende Geometrien
        'für jede Geometrie muss es ein detail geben!
        'das detail geoDetail.Innerpunkt beinhaltet nicht den Mittelpunkt der jeweiligen Geomterie sondern den 
        'wo auch immer liegenden punkt des größten Rechtecks welches in der Geometrie enthalten ist
        'hat eine Geometrie keine sachdaten muss sie kein Detail haben


        Dim punkt As Datenmodel.Punkt

        ' Polygons use their inner point, point geometries their own point.
        If Not Satz?.GeoDaten Is Nothing Then

            If Satz.GeoDaten.LinienTyp = Datenmodel.GrundDaten.GeoDaten.GeoDetailTyp.Polygon Then

                punkt = Satz.GeoDaten.InnerPunkt

            ElseIf Satz.GeoDaten.LinienTyp = Datenmodel.GrundDaten.GeoDaten.GeoDetailTyp.PointOther Then

                punkt = Satz.GeoDaten.Punkt

            End If

            drawString($"N {punkt.Y.ToString("0.00000")}; E {punkt.X.ToString("0.00000")}", 45, y - 1, F2)


        End If

        Zeichung:

        ' The thumbnail needs both a sub-plot and field geodata. The field outline is drawn in
        ' black, and the sub-plot polygon is mapped with the field's Faktor, Left, Bottom and RefY
        ' so both share one scale and origin.
        If Not Satz Is Nothing AndAlso Not schlag.GeoDaten Is Nothing Then

            Dim pts As New List(Of System.Drawing.PointF)

            For Each pt In schlag.GeoDaten.ToolTipPolygon
                pts.Add(New System.Drawing.PointF(pt.X, pt.Y))
            Next
            Dim oldFaktor As Double = schlag.GeoDaten.Faktor
            Dim oldInnerPunktX As Double = schlag.GeoDaten.Left
            Dim oldInnerPunktY As Double = schlag.GeoDaten.Bottom
            Dim oldRefY As Double = schlag.GeoDaten.RefY

            Dim img As New Bitmap(250, 250)
            Dim g As Graphics = Graphics.FromImage(img)
            Using umrissPen As New Pen(System.Drawing.Color.Black, 3)
                g.DrawPolygon(umrissPen, pts.ToArray())
            End Using

            If Not Satz?.GeoDaten Is Nothing AndAlso Satz.GeoDaten.LinienTyp = Datenmodel.GrundDaten.GeoDaten.GeoDetailTyp.Polygon Then
                'in das bild hier kommt der Satz' (nicht der Schlag) egal wie er aktuell gezeichnet wird 
                'aufgrund dessen das er nicht zwingend den schlag inerhalb des Satzes anzeigt
                'hier gibt es das Problem das MIT sicherheit der schlag und der Satz nicht zusammen gezeichnet werden können


                Try

                    Dim pt2 As New List(Of System.Drawing.PointF)

                    For Each pt In Satz.GeoDaten.GetFaktorPolygon(oldFaktor, oldInnerPunktX, oldInnerPunktY, oldRefY)
                        pt2.Add(New System.Drawing.PointF(pt.X, pt.Y))
                    Next

                    g.FillPolygon(Brushes.Red, pt2.ToArray(), FillMode.Alternate)

                Catch ex As Exception
                    ' On failure a message box shows the error and the thumbnail keeps just the
                    ' field outline.
                    MsgBox(ex.ToString)
                End Try

            End If


            Dim ms As New System.IO.MemoryStream()
            img.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
            Dim GeoImage = XImage.FromStream(ms)
            ' Placed relative to the sub-plot title line, at the same x as the field thumbnail.
            gfx.DrawImage(GeoImage, page.Width.Point - 200, y - H2.Height + 3, 50, 50)
            g.Dispose()
            img.Dispose()
            ms.Dispose()

        End If

        y += 20

        If Me.Umfang.Wartezeit Then
            drawErntetermin(schlag, Satz, 114)
        End If

        ' Same label/value layout as the crop rows in createSchlag, with values 114 points right
        ' of the labels.
        If Not Satz Is Nothing Then

            Dim yStart2 As Integer
            yStart2 = y

            drawStringPushY("Fläche:")
            drawStringPushY("Kultur:")
            y = yStart2

            x += 114

            drawStringPushY(If(Satz?.Flaeche Is Nothing, "", Satz.Flaeche.ToString & " ha"), H3)

            If Satz?.Kultur?.Kulturgruppe Is Nothing Then

                drawStringPushY("")

            Else

                drawStringPushX(If((Satz.Kultur.Name) Is Nothing, "", (Satz.Kultur.Name)))
                drawStringPushY(" " & Satz.Kultur.Kulturgruppe.PSCode)

            End If

        End If

        y += 20

    End Sub

    ''' <summary>
    ''' Shows the waiting-period date of the sub-plot, or of the field when there is no sub-plot,
    ''' and "jederzeit" when none is set. Then moves down one H2 line.
    ''' </summary>
    Private Sub drawErntetermin(schlag As Datenmodel.GrundDaten.Schlaege.Schlag, Satz As Datenmodel.GrundDaten.Saetze.Satz, abstand As Integer)

        drawString("Frühester möglicher Erntetermin:")

        Dim dt = If(Satz Is Nothing, schlag?.PSInfo?.Wartezeit, Satz?.PSInfo?.Wartezeit)

        If Not dt Is Nothing Then

            drawDatum(dt, False, x + 112, y, H2)

        Else

            drawString("jederzeit", x + 112, y, H2)

        End If

        y += H2.Height

    End Sub

    ''' <summary>
    ''' One booking detail line. The constructor builds the display texts and measures texthoehe so
    ''' that createBuchungsBereich can plan the page. draw renders at the pdf cursor, adds nutrients
    ''' to the owning Schlagkarte and advances pdf.y.
    ''' </summary>
    Public Class BuchungsDetail

        Private zuordnung As Datenmodel.Buchen.BuchungsZuordnung

        Friend detail As Datenmodel.Buchen.BuchungsDetailElementMaster
        ''' <summary>
        ''' Label text shown before the product name; brush gives it the area colour.
        ''' </summary>
        Public bereich As String = ""
        Public brush As XBrush
        Public texthoehe As Integer = 0

        Private wartezeit As String = ""
        Private gefahren As String = ""
        Private wirkstoffe As String = ""
        Private Indikationen As String = ""
        Private PSGrund As String = ""
        Private RestBrühe As String = ""

        Private pdf As MasterPDF
        Private schlagkartePdf As Schlagkarte

        Sub New(zuordnung As Datenmodel.Buchen.BuchungsZuordnung, detail As Datenmodel.Buchen.BuchungsDetailElementMaster, pdf As MasterPDF)

            Me.zuordnung = zuordnung
            Me.detail = detail

            Me.pdf = pdf

            ' Nutrient totals are collected only when the pdf is a Schlagkarte.
            If TypeOf pdf Is Schlagkarte Then schlagkartePdf = DirectCast(pdf, Schlagkarte)

            ' Case Else covers harvest and any other area, all labelled "Ernte".
            Select Case detail.Bereich

                Case Datenmodel.Buchen.BuchungsBereich.Bestellung

                    bereich = "Bestellung:"
                    brush = pdf.BrushBE

                Case Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz

                    bereich = "Pflanzenschutzmittel:"
                    brush = pdf.BrushPS

                Case Datenmodel.Buchen.BuchungsBereich.PSRahmen

                    bereich = "Brühmenge:"
                    brush = pdf.BrushWA

                Case Datenmodel.Buchen.BuchungsBereich.Mineraldüngung

                    bereich = "Mineraldünger:"
                    brush = pdf.BrushMD

                Case Datenmodel.Buchen.BuchungsBereich.Wirtschaftsdünger

                    bereich = "Wirtschaftsdünger:"
                    brush = pdf.BrushWD

                Case Datenmodel.Buchen.BuchungsBereich.Wassergabe

                    bereich = "Quelle:"
                    brush = pdf.BrushWA

                Case Datenmodel.Buchen.BuchungsBereich.Kontrolle

                    bereich = "Kontrolle:"
                    brush = pdf.BrushKO

                Case Datenmodel.Buchen.BuchungsBereich.Weide

                    bereich = "Beweiung:"
                    brush = pdf.BrushWD

                Case Else

                    bereich = "Ernte"
                    brush = pdf.BrushER

            End Select

            If pdf.BlackWhite Then brush = pdf.BrushBlack

            ' Only spray-frame details can carry the residual-volume note.
            Dim psrd = TryCast(detail, Datenmodel.Buchen.PSRahmenDetail)

            If Not psrd Is Nothing AndAlso psrd.Restmenge Then
                RestBrühe = "Die anfallende Restmenge wurde verdünnt auf der behandelten Fläche ausgebracht."
            Else
                RestBrühe = ""
            End If

            If detail.Bereich = Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz Then

                Dim mittel = CType(detail.Mittel, Datenmodel.Betriebsmittel.PsMittel)

                If Not mittel Is Nothing Then

                    ' Keyed by short ID, so a condition listed on the product and on several
                    ' indications is printed once.
                    Dim gefahrenDictionary As New Dictionary(Of String, String)

                    If Not mittel.Auflagen Is Nothing Then

                        For Each ga In mittel.Auflagen

                            If ga.PSAuflage.IstSFAuflage Then

                                gefahrenDictionary(ga.PSAuflage.IDkurz) = ga.PSAuflage.IDkurz

                            End If

                        Next

                    End If

                    For Each ws In mittel.WirkstoffListe

                        ' Names are joined with " | "; Substring(3) then removes the leading
                        ' separator, e.g. " | A | B" becomes "A | B".
                        If ws.Anzeigen And Not ws.Wirkstoff Is Nothing Then wirkstoffe &= " | " & ws.Wirkstoff.Name

                    Next


                    If wirkstoffe.Length > 3 Then
                        wirkstoffe = wirkstoffe.Substring(3)
                    End If

                    'Indikationen
                    Dim PsDetail = CType(detail, Datenmodel.Buchen.PsDetail)
                    ' Up to five indications are checked; the largest numeric waiting time wins.
                    ' Example: 35, 14 and 56 give "56 Tage"; no value above 0 gives "F".
                    Dim maxWartezeit As Double = 0
                    Dim ind As New List(Of String)
                    If Not PsDetail.Ind1 Is Nothing AndAlso Not PsDetail.Ind1.geloescht Then

                        ind.Add(PsDetail.Ind1.Name)
                        If IsNumeric(PsDetail.Ind1.Wartezeit) Then maxWartezeit = PsDetail.Ind1.Wartezeit

                        If Not PsDetail.Ind1.Auflagen Is Nothing Then
                            For Each ga In PsDetail.Ind1.Auflagen
                                If ga.PSAuflage.IstSFAuflage Then gefahrenDictionary(ga.PSAuflage.IDkurz) = ga.PSAuflage.IDkurz
                            Next
                        End If
                    End If

                    If Not PsDetail.Ind2 Is Nothing AndAlso Not PsDetail.Ind2.geloescht Then

                        ind.Add(PsDetail.Ind2.Name)
                        If IsNumeric(PsDetail.Ind2.Wartezeit) AndAlso PsDetail.Ind2.Wartezeit > maxWartezeit Then
                            maxWartezeit = PsDetail.Ind2.Wartezeit
                        End If
                        If Not PsDetail.Ind2.Auflagen Is Nothing Then
                            For Each ga In PsDetail.Ind2.Auflagen
                                If ga.PSAuflage.IstSFAuflage Then gefahrenDictionary(ga.PSAuflage.IDkurz) = ga.PSAuflage.IDkurz
                            Next
                        End If
                    End If

                    If Not PsDetail.Ind3 Is Nothing AndAlso Not PsDetail.Ind3.geloescht Then

                        ind.Add(PsDetail.Ind3.Name)
                        If IsNumeric(PsDetail.Ind3.Wartezeit) Then
                            If PsDetail.Ind3.Wartezeit > maxWartezeit Then
                                maxWartezeit = PsDetail.Ind3.Wartezeit
                            End If
                        End If
                        If Not PsDetail.Ind3.Auflagen Is Nothing Then
                            For Each ga In PsDetail.Ind3.Auflagen
                                If ga.PSAuflage.IstSFAuflage Then gefahrenDictionary(ga.PSAuflage.IDkurz) = ga.PSAuflage.IDkurz
                            Next
                        End If
                    End If

                    If Not PsDetail.Ind4 Is Nothing AndAlso Not PsDetail.Ind4.geloescht Then

                        ind.Add(PsDetail.Ind4.Name)
                        If IsNumeric(PsDetail.Ind4.Wartezeit) Then
                            If PsDetail.Ind4.Wartezeit > maxWartezeit Then
                                maxWartezeit = PsDetail.Ind4.Wartezeit
                            End If
                        End If
                        If Not PsDetail.Ind4.Auflagen Is Nothing Then
                            For Each ga In PsDetail.Ind4.Auflagen
                                If ga.PSAuflage.IstSFAuflage Then gefahrenDictionary(ga.PSAuflage.IDkurz) = ga.PSAuflage.IDkurz
                            Next
                        End If
                    End If

                    If Not PsDetail.Ind5 Is Nothing AndAlso Not PsDetail.Ind5.geloescht Then

                        ind.Add(PsDetail.Ind5.Name)
                        If IsNumeric(PsDetail.Ind5.Wartezeit) Then
                            If PsDetail.Ind5.Wartezeit > maxWartezeit Then
                                maxWartezeit = PsDetail.Ind5.Wartezeit
                            End If
                        End If
                        If Not PsDetail.Ind5.Auflagen Is Nothing Then
                            For Each ga In PsDetail.Ind5.Auflagen
                                If ga.PSAuflage.IstSFAuflage Then gefahrenDictionary(ga.PSAuflage.IDkurz) = ga.PSAuflage.IDkurz
                            Next
                        End If
                    End If

                    ' Stays False until the first key is added, so spaces go only between
                    ' condition IDs.
                    Dim firstGefahr As Boolean

                    For Each ga In gefahrenDictionary

                        If firstGefahr Then gefahren &= " "
                        gefahren &= ga.Key
                        firstGefahr = True

                    Next

                    If Not PsDetail.PSGrund Is Nothing AndAlso PsDetail.PSGrund.Id > 0 Then
                        PSGrund = PsDetail.PSGrund.Name
                    End If

                    wartezeit = If(maxWartezeit > 0, maxWartezeit.ToString & " Tage", "F")

                    For Each i In ind
                        Indikationen &= " | " & i
                    Next

                    If Indikationen.Length > 3 Then
                        Indikationen = (Indikationen.Substring(3))
                    End If

                End If

            End If

            ' Height is the largest of one F1 line and the wrapped heights of product name (80
            ' wide, +7 for plant protection to fit the registration number line), conditions,
            ' ingredients and indications. The residual note's height is added on top.
            texthoehe = pdf.F1.Height

            Dim h As Integer

            If Not detail.Mittel Is Nothing Then

                h = pdf.getTextHoehe(detail.Mittel.Name, pdf.F1, 80)

                If detail.Bereich = Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz Then h += 7

            End If

            If h > texthoehe Then texthoehe = h

            h = pdf.getTextHoehe(gefahren, pdf.F1, 35)
            If h > texthoehe Then texthoehe = h

            h = pdf.getTextHoehe(wirkstoffe, pdf.F1, xStart2)
            If h > texthoehe Then texthoehe = h

            h = pdf.getTextHoehe(Indikationen, pdf.F1, 100)
            If h > texthoehe Then texthoehe = h

            If RestBrühe <> "" Then texthoehe += pdf.getTextHoehe(RestBrühe, pdf.F1, 400)

        End Sub

        ''' <summary>
        ''' Nutrient contents of the last drawn fertilizer, set in draw.
        ''' </summary>
        Public N As Double = 0
        Public P As Double = 0
        Public K As Double = 0

        ''' <summary>
        ''' Grazing details print days, animal type and count, then stop. Other details print label
        ''' and product, quantity per hectare and total, plant-protection columns, control rating
        ''' and fertilizer nutrients. After y has advanced, seed and harvest extras follow.
        ''' </summary>
        Public Sub draw(KulturBereich As String, Jahr As Integer)

            Dim xStart = pdf.x
            Dim yStart = pdf.y

            If detail.Bereich = Datenmodel.Buchen.BuchungsBereich.Weide Then

                Dim BeweidungsDetail = CType(detail, Datenmodel.Buchen.WeideDetail)

                Dim tage As String = String.Format("{0} Tage, ({1} h)", BeweidungsDetail.Tage, BeweidungsDetail.Stunden)
                pdf.drawString(tage, xStart + 70, yStart)

                pdf.drawString(BeweidungsDetail.Tierart.Name, xStart + 130, yStart)

                pdf.drawString(BeweidungsDetail.Tierzahl.ToString(), xStart + 380, yStart, True)

                pdf.drawString(If(BeweidungsDetail.Tierzahl = 1, "Tier", "Tiere"), xStart + 383, yStart)

                pdf.y += texthoehe

                Exit Sub

            End If

            ' Without a product nothing is drawn and pdf.y is not advanced.
            If detail.Mittel Is Nothing Then Return

            ' Decimal places passed to round: 3 by default, 0 for control and count units.
            Dim mengenUmbruch As Integer = 3
            Dim ProHektar As Boolean = True

            If Not detail.Bereich = Datenmodel.Buchen.BuchungsBereich.Ernte Then

                pdf.drawString(bereich, pdf.F1, brush)
                pdf.drawString(detail.Mittel.Name, xStart + 75, yStart, 80)

                Dim psm = TryCast(detail.Mittel, Datenmodel.Betriebsmittel.PsMittel)

                If Not psm Is Nothing Then

                    pdf.drawString(psm.PSNummer, xStart + 75, yStart + 8, 100, False, New XFont("Calibri", 7))

                End If

            End If

            Dim DosierEinheit As String = If(detail.Mittel?.DosierEH?.Name Is Nothing, "?", detail.Mittel.DosierEH.Name)
            ' Control details show their quantity in percent instead of a unit per hectare.
            Dim DosierEinheitHA As String = If(detail.Bereich = Datenmodel.Buchen.BuchungsBereich.Kontrolle, "%", " " & DosierEinheit & "/ha")

            If Not detail.Mittel.DosierEH Is Nothing AndAlso detail.Mittel.DosierEH.EHTyp = Datenmodel.Stammdaten.Einheiten.Einheit.EinheitTyp.Kontrolle Then
                mengenUmbruch = 0
            End If

            If detail.Bereich = Datenmodel.Buchen.BuchungsBereich.Ernte Then

                Dim ErDetail = CType(detail, Datenmodel.Buchen.ErDetail)
                Dim kultur = CType(ErDetail.Mittel, Datenmodel.GrundDaten.Kulturen.Kultur)

                If ErDetail.Nebenprodukt Then

                    pdf.drawString("Nebenprodukt von " & kultur.Kulturgruppe.Name, xStart + 265, yStart)

                Else

                    Dim text = kultur.Kulturgruppe.Name

                    If Not ErDetail.NutzungsTyp Is Nothing Then
                        text &= " - " & ErDetail.NutzungsTyp.Name
                    End If

                    If Not ErDetail.NutzungsNr Is Nothing Then
                        text &= " (" & ErDetail.NutzungsNr.Name & ")"
                    End If

                    pdf.drawString(text, xStart + 265, yStart)

                End If

                ' A packaging unit replaces the product's unit. Counted harvests without packaging
                ' but with a total amount are shown unscaled and get no total column.
                If Not ErDetail.Verpackung Is Nothing Then

                    DosierEinheit = ErDetail.Verpackung.DosierEH.Name

                    If ErDetail.Verpackung.DosierEH.EHTyp = Datenmodel.Stammdaten.Einheiten.Einheit.EinheitTyp.Anzahl Then
                        mengenUmbruch = 0
                    End If

                    DosierEinheitHA = DosierEinheit & "/ha"

                Else

                    If ErDetail.Mittel.DosierEH.EHTyp = Datenmodel.Stammdaten.Einheiten.Einheit.EinheitTyp.Anzahl AndAlso ErDetail.GesamtMenge.HasValue Then

                        DosierEinheitHA = DosierEinheit
                        mengenUmbruch = 0
                        ProHektar = False

                    End If

                End If

            End If

            ' Control products whose name starts with "kc stadium" show no quantity.
            If Not detail.Bereich = Datenmodel.Buchen.BuchungsBereich.Kontrolle OrElse Not detail.Mittel.Name.ToLower.StartsWith("kc stadium") Then _
                pdf.drawString(round(detail.FaktorMenge(zuordnung.Faktor), mengenUmbruch) & " " & DosierEinheitHA, xStart + 200, yStart, True)

            If Not detail.Bereich = Datenmodel.Buchen.BuchungsBereich.Kontrolle AndAlso ProHektar = True Then

                ' Total = area × quantity per hectare × Anteil, with the sub-plot area used for
                ' field-level assignments. Example: 2.5 ha × 3 l/ha × 1 gives 7.5 l.
                pdf.drawString(round((If(zuordnung.Satz Is Nothing AndAlso Not LocalSatz Is Nothing, LocalSatz.Flaeche, zuordnung.Einsatzflaeche) * detail.FaktorMenge(zuordnung.Faktor)) * detail.Anteil, mengenUmbruch) & " " & DosierEinheit, xStart + 255, yStart, True)

            End If

            pdf.drawString(wartezeit, xStart + 295, yStart, True)
            pdf.drawString(gefahren, xStart + 330, yStart, 35, True)
            pdf.drawString(wirkstoffe, xStart + 390, yStart, xStart2, True)

            pdf.drawString(Indikationen, xStart + 505, yStart, 100, True)

            ' The treatment reason goes in small italics under the quantity columns.
            pdf.drawString(PSGrund, xStart + 180, yStart + 9, 250, False, New XFont("Calibri", 6.5, XFontStyleEx.Italic))

            ' Placed at the bottom of the reserved height, so it sits below the tallest wrapped
            ' column.
            If RestBrühe <> "" Then pdf.drawString(RestBrühe, xStart + 75, yStart + texthoehe - pdf.getTextHoehe(RestBrühe, pdf.F1, 400) - 2, 400)

            If TypeOf detail Is Datenmodel.Buchen.KoDetail Then

                Dim koDetail = DirectCast(detail, Datenmodel.Buchen.KoDetail)

                If Not koDetail.Schadschwelle Is Nothing Then

                    ' The rating is drawn in the waiting-time column.
                    pdf.drawString("Bonitur: " & koDetail.Schadschwelle.Name, xStart + 295, yStart, True)

                End If

            End If

            If detail.Bereich = Datenmodel.Buchen.BuchungsBereich.Mineraldüngung Or detail.Bereich = Datenmodel.Buchen.BuchungsBereich.Wirtschaftsdünger Then

                If detail.Bereich = Datenmodel.Buchen.BuchungsBereich.Mineraldüngung Then

                    Dim Muduener = CType(detail.Mittel, Datenmodel.Betriebsmittel.MineralDuenger)

                    N = Muduener.NGehalt
                    P = Muduener.PGehalt
                    K = Muduener.KGehalt

                    If Not schlagkartePdf Is Nothing Then

                        ' Example: 27 % N with GrundMenge 300 adds 81 to NM and prints "27% = 81
                        ' kg/ha". A zero content prints only "0%".
                        schlagkartePdf.NM += (N / 100) * detail.GrundMenge
                        schlagkartePdf.PM += (P / 100) * detail.GrundMenge
                        schlagkartePdf.KM += (K / 100) * detail.GrundMenge

                    End If

                Else

                    Dim Wduener = CType(detail.Mittel, Datenmodel.Betriebsmittel.WirtschaftsDuenger)

                    N = Wduener.Nwirksam(KulturBereich, Jahr)
                    P = Wduener.PGehalt
                    K = Wduener.KGehalt

                    If Not schlagkartePdf Is Nothing Then

                        schlagkartePdf.NW += (N / 1000) * detail.GrundMenge
                        schlagkartePdf.PW += (P / 1000) * detail.GrundMenge
                        schlagkartePdf.KW += (K / 1000) * detail.GrundMenge

                    End If

                End If


                pdf.drawString("N", xStart + 265, yStart, pdf.H3)
                pdf.drawString("P", xStart + 345, yStart, pdf.H3)
                pdf.drawString("K", xStart + 425, yStart, pdf.H3)

                If detail.Bereich = Datenmodel.Buchen.BuchungsBereich.Mineraldüngung Then
                    pdf.drawString(N.ToString & "%" & If(N = 0, "", (" = " & round((N / 100) * detail.GrundMenge, 2) & " kg/ha")), xStart + 271, yStart)
                    pdf.drawString(P.ToString & "%" & If(P = 0, "", (" = " & round((P / 100) * detail.GrundMenge, 2) & " kg/ha")), xStart + 351, yStart)
                    pdf.drawString(K.ToString & "%" & If(K = 0, "", (" = " & round((K / 100) * detail.GrundMenge, 2) & " kg/ha")), xStart + 431, yStart)
                Else
                    pdf.drawString(N.ToString & "kg" & If(N = 0, "", (" = " & round((N / 1000) * detail.GrundMenge, 2) & " kg/ha")), xStart + 271, yStart)
                    pdf.drawString(P.ToString & "kg" & If(P = 0, "", (" = " & round((P / 1000) * detail.GrundMenge, 2) & " kg/ha")), xStart + 351, yStart)
                    pdf.drawString(K.ToString & "kg" & If(K = 0, "", (" = " & round((K / 1000) * detail.GrundMenge, 2) & " kg/ha")), xStart + 431, yStart)
                End If

            End If

            ' Later drawing still uses yStart, so the seed data below lands on the row just
            ' finished.
            pdf.y += texthoehe

            If detail.Bereich = Datenmodel.Buchen.BuchungsBereich.Bestellung Then

                Dim BEDetail = CType(detail, Datenmodel.Buchen.BeDetail)

                pdf.drawString(BEDetail.KennNr, xStart + 505, yStart, 100, True)

                If BEDetail.Keimfaehigkeit IsNot Nothing AndAlso BEDetail.TKG IsNot Nothing AndAlso BEDetail.TKG > 0 AndAlso BEDetail.Keimfaehigkeit > 0 Then

                    ' Germinating seeds per m² = GrundMenge / TKG × KF, e.g. 180 / 45 × 95 = 380.
                    Dim menge = detail.GrundMenge / BEDetail.TKG.Value
                    Dim kuerner = Math.Round(menge * BEDetail.Keimfaehigkeit.Value, 1)

                    pdf.drawString("KF: " & BEDetail.Keimfaehigkeit.Value.ToString & "%, TKG: " & BEDetail.TKG.ToString & " g, -> " & kuerner & " Kö/m²", xStart + 400, yStart, 120, True)

                End If

            End If

            ' schlagkartePdf must be set here, so this path needs a Schlagkarte pdf.
            If detail.Bereich = Datenmodel.Buchen.BuchungsBereich.Ernte AndAlso schlagkartePdf.Umfang.VorernteDokumentation Then

                ' Only for crop categories "O" or "G" or this one crop group Id.
                If zuordnung.Schlag.Hauptkultur?.Kulturgruppe?.KulturKategorie?.Key = "O" OrElse zuordnung.Schlag.Hauptkultur?.Kulturgruppe?.KulturKategorie?.Key = "G" OrElse zuordnung.Schlag.Hauptkultur?.Kulturgruppe?.Id = Guid.Parse("AAAAAAAA-AAAA-AAAA-0008-000000000035") Then

                    Dim ErDetail = CType(detail, Datenmodel.Buchen.ErDetail)

                    If Not ErDetail.Erntereife Is Nothing OrElse Not ErDetail.Befahrbar Is Nothing OrElse Not ErDetail.Unkraeuter Is Nothing OrElse Not ErDetail.Faekalien Is Nothing Then

                        yStart = pdf.y + 3

                        ' Four checkboxes spaced a quarter of the page width apart; pdf.y then
                        ' moves below them by texthoehe.
                        pdf.drawCheckbox(ErDetail.Erntereife, "Erntereife", xStart, yStart)
                        pdf.drawCheckbox(ErDetail.Befahrbar, "Befahrbar", CInt(xStart + pdf.page.Width.Point / 4), yStart)
                        pdf.drawCheckbox(ErDetail.Unkraeuter, "Unkraeuter", CInt(xStart + (pdf.page.Width.Point / 4 * 2)), yStart)
                        pdf.drawCheckbox(ErDetail.Faekalien, "Faekalien", CInt(xStart + (pdf.page.Width.Point / 4 * 3)), yStart)

                        pdf.y = yStart + texthoehe

                    End If

                End If

            End If

        End Sub

    End Class

End Class
