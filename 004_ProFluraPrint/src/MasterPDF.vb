' Base class for PDF reports drawn with PdfSharp. It holds one document, the current page with its
' graphics and text formatter, and a drawing cursor (x, y) that every helper reads and some move.
' The required order is: init sets the output path, createPage adds a page and resets y, the draw
' helpers lay out content, and speichern writes and closes the file. All drawString overloads lead
' into one core method, which draws through the formatter, measures the height with getTextHoehe
' and can advance the cursor. createBetrieb draws a header block with logo, address and number
' box, and drawWidgetKommentar draws a framed comment that moves to a new page when it would not
' fit.
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Drawing.Layout
Imports PdfSharp.Pdf
Imports PdfSharp.Fonts
Imports System.IO
Imports Datenmodel

Public MustInherit Class MasterPDF

    ''' <summary>
    ''' Filled from the Daten singleton when each report object is created.
    ''' </summary>
    Friend DModell As Daten = Daten.Instance
    Friend Pfad As String
    Friend BlackWhite As Boolean = False
    ''' <summary>
    ''' Loaded once per report object, from the Images folder under the process's current directory
    ''' rather than the executable's folder.
    ''' </summary>
    Friend logoPF As XImage = XImage.FromFile(Path.Combine(Environment.CurrentDirectory, "Images", "Logo.png"))
    Private KundenLogoVerwenden As Boolean

    ''' <summary>
    ''' xStart is the left margin for text. yStart is where createPage puts the cursor's y on each
    ''' new page.
    ''' </summary>
    Friend Const xStart As Integer = 45
    Friend Const xEnde As Integer = 20
    Friend Const yStart As Integer = 20
    ''' <summary>
    ''' Shared drawing cursor. The PushX/PushY helpers and the layout methods move it, while plain
    ''' drawString calls only read it.
    ''' </summary>
    Friend x As Integer = xStart
    Friend y As Integer = yStart
    ''' <summary>
    ''' createBetrieb and drawWidgetKommentar also use these as scratch values, so after those calls
    ''' they hold whatever size was laid out last.
    ''' </summary>
    Friend width As Integer = 0
    Friend height As Integer = 0
    ''' <summary>
    ''' Largest text height measured so far. drawString and getTextHoehe only ever raise it.
    ''' </summary>
    Private texthoehe As Integer = 0

    Friend document As PdfDocument
    Friend page As PdfPage
    Friend gfx As XGraphics
    ''' <summary>
    ''' Bound to one page's graphics, so createPage builds a new one for each page.
    ''' </summary>
    Private tf As XTextFormatter


    ''' <summary>
    ''' One colour per booking area. getPen maps these to areas through the matching pens.
    ''' </summary>
    Friend MM As XColor = XColor.FromArgb(205, 138, 96)
    Friend BE As XColor = XColor.FromArgb(131, 198, 74)
    Friend PS As XColor = XColor.FromArgb(255, 95, 95)
    Friend MD As XColor = XColor.FromArgb(228, 198, 0)
    Friend WD As XColor = XColor.FromArgb(255, 114, 227)
    Friend WA As XColor = XColor.FromArgb(117, 121, 255)
    Friend ER As XColor = XColor.FromArgb(77, 187, 191)
    Friend KO As XColor = XColor.FromArgb(255, 95, 42)

    ''' <summary>
    ''' BlackWhite is read only by getPen, so these brushes keep their colour in black-and-white
    ''' mode too.
    ''' </summary>
    Friend BrushMM As XSolidBrush = New XSolidBrush(MM)
    Friend BrushBE As XSolidBrush = New XSolidBrush(BE)
    Friend BrushPS As XSolidBrush = New XSolidBrush(PS)
    Friend BrushMD As XSolidBrush = New XSolidBrush(MD)
    Friend BrushWD As XSolidBrush = New XSolidBrush(WD)
    Friend BrushWA As XSolidBrush = New XSolidBrush(WA)
    Friend BrushER As XSolidBrush = New XSolidBrush(ER)
    Friend BrushKO As XSolidBrush = New XSolidBrush(KO)
    Friend BrushBlack = New XSolidBrush(XColor.FromArgb(0, 0, 0))

    Friend F1 As XFont = New XFont("Calibri", 8, Nothing)
    Friend F2 As XFont = New XFont("Calibri", 7, Nothing)
    Friend F3 As XFont = New XFont("Calibri", 4, Nothing)
    Friend H1 As XFont = New XFont("Calibri", 14, XFontStyleEx.Bold)
    Friend H2 As XFont = New XFont("Calibri", 10, XFontStyleEx.Bold)
    Friend H3 As XFont = New XFont("Calibri", 8, XFontStyleEx.Bold)
    Friend T1 As XFont = New XFont("Calibri", 10, Nothing)

    Friend penBlack As XPen = New XPen(XColor.FromArgb(0, 0, 0))
    Friend penDark As XPen = New XPen(XColor.FromKnownColor(XKnownColor.Gray))
    Friend penMM As XPen = New XPen(MM)
    Friend penBE As XPen = New XPen(BE)
    Friend penPS As XPen = New XPen(PS)
    Friend penMD As XPen = New XPen(MD)
    Friend penWD As XPen = New XPen(WD)
    Friend penWA As XPen = New XPen(WA)
    Friend penER As XPen = New XPen(ER)
    Friend penKO As XPen = New XPen(KO)

    ''' <summary>
    ''' The fonts above need a resolver before the first report is made.
    ''' </summary>
    Shared Sub New()
        If GlobalFontSettings.FontResolver Is Nothing Then GlobalFontSettings.FontResolver = New CalibriFontResolver
    End Sub

    ''' <summary>
    ''' Black-and-white mode overrides every area with gray. Unlisted areas are drawn black.
    ''' </summary>
    Friend Function getPen(ByVal bereich As Datenmodel.Buchen.BuchungsBereich) As XPen
        If BlackWhite Then
            Return penDark
        End If
        Select Case bereich
            Case Global.Datenmodel.Buchen.BuchungsBereich.Mechanisch
                Return penMM
            Case Global.Datenmodel.Buchen.BuchungsBereich.Bestellung
                Return penBE
            Case Global.Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz
                Return penPS
            Case Global.Datenmodel.Buchen.BuchungsBereich.Mineraldüngung
                Return penMD
            Case Global.Datenmodel.Buchen.BuchungsBereich.Wirtschaftsdünger
                Return penWD
            Case Global.Datenmodel.Buchen.BuchungsBereich.Wassergabe
                Return penWA
            Case Global.Datenmodel.Buchen.BuchungsBereich.Ernte
                Return penER
            Case Global.Datenmodel.Buchen.BuchungsBereich.Kontrolle
                Return penKO
            Case Else
                Return penBlack
        End Select
    End Function

    ''' <summary>
    ''' Must run before createPage, because it creates the document. It adds no page itself.
    ''' </summary>
    Friend Sub init(ByVal Dateiname As String, Optional ByVal UseKundenLogo As Boolean = False)
        document = New PdfDocument

        ' A name without a dot is kept whole as str(0).
        Dim str() = Dateiname.Split(".")
        ' Keeps only the part of the name before the first dot. Adds the current time and
        ' milliseconds so reports made within the same second get distinct names. Colons from
        ' the time and slashes from the date (in cultures that write it so) are replaced, since
        ' they are not allowed in file names.
        Dateiname = str(0) & "_" & Now.ToString & " " & Now.Millisecond & ".pdf"
        Dateiname = Dateiname.Replace(":", "_").Replace("/", "_")

        ' The report is written to the user's temp folder, and speichern later saves to this path.
        Pfad = Path.Combine(Path.GetTempPath(), Dateiname)
        KundenLogoVerwenden = UseKundenLogo

    End Sub

    ''' <summary>
    ''' Each page gets its own graphics and formatter. y goes back to yStart, but x is left where it
    ''' was.
    ''' </summary>
    Friend Sub createPage()
        page = document.AddPage()
        gfx = XGraphics.FromPdfPage(page)

        tf = New XTextFormatter(gfx)
        y = yStart
    End Sub

    ''' <summary>
    ''' The y parameter hides the cursor field. Callers pass the bottom the next content would
    ''' reach. Anything within 40 points of the page bottom starts a new page, and the True result
    ''' tells the caller that the cursor y was reset. On a page 842 points high, a bottom of 810
    ''' triggers a break.
    ''' </summary>
    Friend Function createPageWennNoetig(y As Integer) As Boolean
        If y < page.Height.Point - 40 Then
            ' wir haben genügend platz, daher keine neue Seite
            Return False
        Else
            createPage()
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns the saved path, or Nothing after showing a message if Save or Close throws. The
    ''' document is closed only when saving succeeds.
    ''' </summary>
    Friend Function speichern() As String
        Try
            document.Save(Pfad)
            document.Close()
            Return Pfad
        Catch ex As Exception
            MsgBox("Datei bereits vorhanden. Bitte PDF-Reader schliessen", MsgBoxStyle.Information, "ProFlura")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Core text routine behind every overload. It returns the height used, in points, and returns
    ''' 0 without drawing for Nothing or empty text. A negative width is logged and treated as 0. A
    ''' missing font or brush falls back to F1 or black.
    ''' </summary>
    Friend Function drawString(ByVal text As String, ByVal x As Integer, ByVal y As Integer, ByVal font As XFont, ByVal brush As XBrush, ByVal pushX As Boolean, ByVal pushY As Boolean, Optional rechtsbuendig As Boolean = False, Optional ByVal width As Integer = 0) As Integer
        If width < 0 Then
            Global.Datenmodel.Print.LogLokal("ProFluraPrint -> MasterPDF -> drawString: width=" & width)
            width = 0
        End If
        ' Width 0 means no width was given. Left-aligned text then gets a 900-wide box, so it
        ' stays on one line. Right-aligned text uses x itself as the width, so the box runs from 0
        ' to x and the text ends at x. For example, x=500 gives a rectangle at 0 that is 500 wide.
        Dim pWidth As Boolean = width = 0
        If text Is Nothing OrElse text = "" Then
            Return 0
        End If
        If font Is Nothing Then
            font = F1
        End If
        If brush Is Nothing Then
            brush = XBrushes.Black
        End If

        tf.Alignment = If(rechtsbuendig, XParagraphAlignment.Right, XParagraphAlignment.Left)

        If rechtsbuendig Then
            tf.Alignment = XParagraphAlignment.Right
            If pWidth Then width = x
            x -= width
        Else
            If pWidth Then width = 900
        End If
        tf.DrawString(text, font, brush, New XRect(x, y, width, 300), XStringFormats.TopLeft)

        ' Without a width, the height is taken as one line of the font. With a width, the
        ' word-wrap estimate is used.
        Dim height As Integer = If(pWidth, font.Height, getTextHoehe(text, font, width))
        ' pushY places the cursor just below the drawn text. pushX moves x by the unwrapped text
        ' width, measured from the start point after any right-align shift.
        If pushY Then Me.y = y + height
        If pushX Then Me.x = x + getTextlaenge(text, font)
        If height > texthoehe Then texthoehe = height
        Return height
    End Function

    ''' <summary>
    ''' Estimates wrapped height by laying out space-separated words greedily, starting with one
    ''' line. Each placed word adds a space width, including the first word. Example with width 100,
    ''' space 2 and words 60 and 50: 2+60=62 fits, then 62+2+50=114 does not, so the result is two
    ''' lines.
    ''' </summary>
    Friend Function getTextHoehe(ByVal text As String, ByVal font As XFont, ByVal width As Integer) As Integer
        If text Is Nothing Then
            Return 0
        End If
        Dim result As Integer = font.Height
        Dim words As String() = text.Split(" ")

        Dim laengeTextInZeile As Double = 0
        ' The width of one space is taken as the difference between measuring "x x" and "xx".
        Dim laengeLeerzeichen As Integer = getTextlaenge("x x", font) - getTextlaenge("xx", font)
        For Each word In words
            Dim laengeWort As Double = getTextlaenge(word, font)
            If laengeTextInZeile + laengeLeerzeichen + laengeWort <= width Then
                'Wort past noch in die zeile
                laengeTextInZeile += (laengeLeerzeichen + laengeWort)
            Else
                If laengeTextInZeile > 0 Then
                    ' The word that did not fit starts the next line, and that line's fill begins
                    ' with the word's width.
                    laengeTextInZeile = laengeWort
                    result += font.Height
                Else
                    'Wort passt schon allein nicht in die zeile
                    'rest-lange bestimmen
                    laengeTextInZeile = laengeWort Mod width
                    ' A word wider than the line on its own takes one line per started width. A
                    ' 250-wide word in a 100-wide line takes 3 lines.
                    result += (font.Height * (Math.Ceiling(laengeWort / width) - 1))
                End If

            End If
        Next
        ' Wrapped heights also feed the running maximum in texthoehe.
        If result > texthoehe Then texthoehe = result
        Return result
    End Function

    ''' <summary>
    ''' Measures with the current page's graphics, so a page must exist first. Nothing measures 0.
    ''' </summary>
    Friend Function getTextlaenge(ByVal text As String, Optional ByVal font As XFont = Nothing) As Double
        If text Is Nothing Then
            Return 0
        End If
        If font Is Nothing Then font = F1
        Return gfx.MeasureString(text, font).Width
    End Function

    ''' <summary>
    ''' Draws red heading text at the cursor without moving it.
    ''' </summary>
    Friend Function drawError(ByVal text As String) As Integer
        Return drawString(text, x, y, H2, XBrushes.Red, False, False, False)
    End Function

    ''' <summary>
    ''' This overload and the two below draw left- or right-aligned text and never move the cursor.
    ''' </summary>
    Friend Function drawString(ByVal text As String, Optional ByVal font As XFont = Nothing, Optional ByVal brush As XBrush = Nothing) As Integer
        Return drawString(text, x, y, font, brush, False, False, False)
    End Function

    Friend Function drawString(ByVal text As String, ByVal x As Integer, ByVal y As Integer, Optional ByVal font As XFont = Nothing, Optional ByVal brush As XBrush = Nothing) As Integer
        Return drawString(text, x, y, font, brush, False, False, False)
    End Function

    Friend Function drawString(ByVal text As String, ByVal x As Integer, ByVal y As Integer, rechtsbuendig As Boolean, Optional ByVal font As XFont = Nothing, Optional ByVal brush As XBrush = Nothing) As Integer
        Return drawString(text, x, y, font, brush, False, False, rechtsbuendig)
    End Function

    Friend Function drawString(ByVal text As String, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, Optional ByVal rechtsbuendig As Boolean = False, Optional ByVal font As XFont = Nothing, Optional ByVal brush As XBrush = Nothing) As Integer
        Return drawString(text, x, y, font, brush, False, False, rechtsbuendig, width)
    End Function

    ''' <summary>
    ''' The PushY variants set y just below the drawn text, so repeated calls stack lines downward.
    ''' </summary>
    Friend Function drawStringPushY(ByVal text As String, Optional ByVal font As XFont = Nothing, Optional ByVal brush As XBrush = Nothing) As Integer
        Return drawString(text, x, y, font, brush, False, True, False)
    End Function

    Friend Function drawStringPushY(ByVal text As String, ByVal x As Integer, ByVal y As Integer, Optional ByVal font As XFont = Nothing, Optional ByVal brush As XBrush = Nothing) As Integer
        Return drawString(text, x, y, font, brush, False, True, False)
    End Function

    Friend Function drawStringPushY(ByVal text As String, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, Optional ByVal rechtsbuendig As Boolean = False, Optional ByVal font As XFont = Nothing, Optional ByVal brush As XBrush = Nothing) As Integer
        Return drawString(text, x, y, font, brush, False, True, rechtsbuendig, width)
    End Function

    ''' <summary>
    ''' Moves x past the text so the next call continues on the same line. y stays unchanged.
    ''' </summary>
    Friend Function drawStringPushX(ByVal text As String, Optional ByVal font As XFont = Nothing) As Integer
        Return drawString(text, x, y, font, Nothing, True, False)
    End Function

    ''' <summary>
    ''' Draws nothing and returns 0 for a missing date.
    ''' </summary>
    Friend Function drawDatum(datum As DateTime?, ShowTime As Boolean, ByVal x As Integer, ByVal y As Integer, Optional ByVal font As XFont = Nothing, Optional ByVal brush As XBrush = Nothing) As Integer
        If datum Is Nothing Then
            Return 0
        End If
        ' The time is added only when ShowTime is set and the year is after 2025. Otherwise only
        ' the day, month and year are shown.
        Dim text As String = If(ShowTime AndAlso datum.Value.Year > 2025, datum.Value.ToString("dd.MM.yyyy HH:mm"), datum.Value.ToString("dd.MM.yyyy"))
        Return drawString(text, x, y, font, brush, False, False)
    End Function

    ''' <summary>
    ''' Draws the date only, at the cursor, without moving it.
    ''' </summary>
    Friend Function drawDatum(datum As DateTime?) As Integer
        Return drawDatum(datum, False, x, y, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Draws an 8-point box one point below y, with the label 10 points to the right. True adds a
    ''' tick mark, Nothing puts "?" in the box, and False leaves the box empty. The cursor is not
    ''' moved.
    ''' </summary>
    Friend Sub drawCheckbox(ByVal value As Boolean?, Optional ByVal text As String = "", Optional ByVal x As Integer? = Nothing, Optional ByVal y As Integer? = Nothing)
        If x Is Nothing Then x = Me.x
        If y Is Nothing Then y = Me.y
        gfx.DrawRoundedRectangle(penBlack, New XRect(x, y + 1, 8, 8), New XSize(2, 2))
        If value Then
            gfx.DrawLines(penBlack, New XPoint() {New XPoint(x + 6, y + 3), New XPoint(x + 3, y + 7), New XPoint(x + 2, y + 5)})
        End If
        If value Is Nothing Then
            drawString("?", x + 2, y)
        End If
        drawString(text, x + 10, y)
    End Sub

    ''' <summary>
    ''' Column layout: nummer 1 is drawn left-aligned at the cursor x. Other columns are
    ''' right-aligned, ending at x+40+70*nummer. With x=45 and nummer 2, the text ends at 225.
    ''' </summary>
    Friend Sub printDuengebedarf(ByVal text As String, ByVal nummer As Integer)
        If nummer > 1 Then
            ' Because the unit is appended before the empty-text check, an empty value in columns
            ' above 1 still prints " kg/ha".
            text &= " kg/ha"
        End If
        drawString(text, If(nummer = 1, x, x + 40 + (70 * nummer)), y, nummer <> 1)
    End Sub

    Friend Sub printDuengebedarf(ByVal text As Double, ByVal nummer As Integer)
        printDuengebedarf(text.ToString(), nummer)
    End Sub

    ''' <summary>
    ''' A Nothing value becomes an empty string, so only the unit shows in columns above 1.
    ''' </summary>
    Friend Sub printDuengebedarf(ByVal text As Integer?, ByVal nummer As Integer)
        printDuengebedarf(text.ToString(), nummer)
    End Sub

    ''' <summary>
    ''' Dates use the short date format and get no unit suffix.
    ''' </summary>
    Friend Sub printDuengebedarf(ByVal text As Date, ByVal nummer As Integer)
        drawString(text.ToShortDateString(), If(nummer = 1, x, x + 40 + (70 * nummer)), y, nummer <> 1)
    End Sub

    ''' <summary>
    ''' Column 3 shows only the pH value with one decimal and ignores text. Other columns show the
    ''' rounded mg value when it is above 0, followed by text in parentheses. For example, Wert 12.6
    ''' and text "A" give "13 mg (A)".
    ''' </summary>
    Friend Sub printDuengebedarf(ByVal text As String, ByVal Wert As Double, ByVal nummer As Integer)
        Dim str As String = ""
        If nummer = 3 Then
            str = "pH-Wert " & Wert.ToString("0.0")
        Else
            If Wert > 0 Then
                str = Wert.ToString("0") & " mg "
            End If
            str &= "(" & text & ")"
        End If
        drawString(str, If(nummer = 1, x, x + 40 + (70 * nummer)), y, nummer <> 1)
    End Sub

    ''' <summary>
    ''' Starts at the left margin and the caller's current y. If the contact name is missing, it
    ''' draws an error and lays out nothing else.
    ''' </summary>
    Friend Sub createBetrieb(ByVal betrieb As Datenmodel.GrundDaten.Betriebe.Betrieb)
        x = xStart
        If betrieb?.Kontakt?.Name Is Nothing Then
            drawError("Betrieb nicht gefunden")
            Exit Sub
        End If

        Dim KundenLogoPath As String = System.IO.Path.Combine(Environment.CurrentDirectory, "Images", "KundenLogo.png")
        If KundenLogoVerwenden AndAlso File.Exists(KundenLogoPath) Then
            ' The "erstellt mit" label and a small program logo are placed at the top right, 452
            ' points from the margin.
            Dim XPostionErstelltMit = x + 500 - 48
            drawString("erstellt mit", XPostionErstelltMit, y + 5)
            gfx.DrawImage(logoPF, XPostionErstelltMit + 38, y + 5, 37.5, 10.5)

            Dim CustomerLogo As XImage = XImage.FromFile(KundenLogoPath)
            Dim PBoxDimensions As XSize = CustomerLogo.Size
            ' Maximale Größe festlegen (150x100)
            Dim maxWidth As Double = 150
            Dim maxHeight As Double = 100
            Dim width = PBoxDimensions.Width
            Dim height = PBoxDimensions.Height
            ' Scales the customer logo down with its aspect ratio kept. A wide 600x300 image is
            ' divided by 4 to 150x75. A tall 200x400 image skips the first step and is divided by
            ' 4 to 50x100.
            If width > maxWidth AndAlso width >= height Then
                Dim faktor2 As Double = width / maxWidth
                height = height / faktor2
                width = width / faktor2
            End If
            If height > maxHeight AndAlso height > width Then
                Dim faktor2 As Double = height / maxHeight
                height = height / faktor2
                width = width / faktor2
            End If
            gfx.DrawImage(CustomerLogo, x, y, width, height)
            CustomerLogo.Dispose()
            ' The cursor moves below the scaled logo plus a 5-point gap. The default logo is 42
            ' high and is followed by a 65-point step.
            y += height + 5
        Else
            gfx.DrawImage(logoPF, x, y, 150, 42)
            y += 65
        End If
        drawStringPushY(betrieb.Kontakt.Name & " " & betrieb.Kontakt.Vorname, H3)
        drawStringPushY(betrieb.Kontakt.Strasse)
        drawStringPushY(betrieb.Kontakt.PLZ & " " & betrieb.Kontakt.Ort)

        ' The number box is 280 wide and placed 20 points from the right edge. On a 595-point-wide
        ' page it starts at 295. x1, x2 and x3 are the left edges of its four columns.
        width = 280
        x = page.Width.Point - width - 20
        Dim x1 As Integer = x + xStart
        Dim x2 As Integer = x + 150
        Dim x3 As Integer = x + 220

        ' The box is moved up 45 points to sit beside the address lines. Its height reuses the
        ' value 45 held in xStart.
        y += -45
        Dim y2 As Integer = y + 20
        height = xStart
        gfx.DrawRoundedRectangle(penBlack, New XRect(x, y, width, height), New XSize(5, 5))
        ' A separator under the title row and dividers at x1 and x2 only. The last column, at x3,
        ' has no line of its own.
        gfx.DrawLine(penBlack, x, y2 - 2, x + width, y2 - 2)
        gfx.DrawLine(penBlack, x1, y2 - 2, x1, y + height)
        gfx.DrawLine(penBlack, x2, y2 - 2, x2, y + height)
        x = x + 5
        drawString("Unternehmensnummer", x, y + 4, H3)
        y = y2
        drawStringPushY("Land")
        ' The state code is padded to two digits.
        drawString(betrieb.BLand.ToString.PadLeft(2, "0"))
        x = x1 + 5
        y = y2

        drawStringPushY("Ortsnummer")
        Dim OrtsNummer As GrundDaten.BetriebsNummern.BetriebsNummer = betrieb.Betriebsnummern.Values.Where(Function(N) N.Anzeigen AndAlso N.ZugeordneteNummer.Id = 6).FirstOrDefault
        ' When the farm has no Ortsnummer of its own, the first displayed Betriebsnummer whose
        ' assigned number has Id 6 is used, as stored. Otherwise the farm's value is padded to 6
        ' digits.
        drawString(If(String.IsNullOrEmpty(betrieb.Ortsnummer), If(OrtsNummer Is Nothing, "", OrtsNummer.Nummer), betrieb.Ortsnummer?.PadLeft(6, "0")))

        x = x2 + 5
        y = y2
        drawStringPushY("Lfd. Nr.")
        drawString(betrieb.LfdNr?.PadLeft(5, "0"))

        x = x3 + 5
        y = y2
        drawStringPushY("PZ")
        drawString(betrieb.PZ)
        ' Leaves 30 points below the value row before the next content.
        y += 30

    End Sub
    ''' <summary>
    ''' Nothing also equals "" in Visual Basic, so a missing comment draws nothing as well.
    ''' </summary>
    Public Sub drawWidgetKommentar(kommentar As String, Optional titel As String = "")
        If kommentar = "" Then Exit Sub
        x = xStart

        width = page.Width.Point - x - 20

        Dim TextWidth = width - 20
        ' The box is full width. Its height is the wrapped text height plus 20 points of padding.
        height = getTextHoehe(kommentar, F1, TextWidth) + 20
        ' The page-break check includes the title line and its gap when a title is given.
        createPageWennNoetig(y + height + If(titel = "", 0, H3.Height + 5))

        If titel <> "" Then
            drawStringPushY(titel, H3)
            y += 5
        End If

        ' The frame is drawn 10 points shorter than the reserved height, which leaves a gap before
        ' whatever follows.
        gfx.DrawRoundedRectangle(penBlack, New XRect(x, y, width, height - 10), New XSize(5, 5))
        drawString(kommentar, x + 10, y + 5, TextWidth, False, F1)
        y += height
    End Sub
End Class
