''' <summary>
''' Builds a one-page transport document PDF for an Auslagerung, showing the Betrieb of its Lager,
''' labelled fields for recipient, date, goods, carrier, vehicle, loading and unloading, and a table
''' of the last three vehicle uses. It returns the result of speichern. drawTitel writes a label at
''' the left, and drawInhalt writes its value 80 points to the right, optionally underlined, each
''' advancing y by the font height plus 9.
''' </summary>
Public Class Transport
    Inherits ProFluraPrint.MasterPDF

    Sub New(ByVal Dateiname As String)
        MyBase.init(Dateiname, False)
    End Sub

    Function Create(ByVal value As Datenmodel.Lagerung.Auslagerungen.Auslagerung) As String

        createPage()

        createBetrieb(value.LagerNutzung.LagerZelle.Lager.Betrieb)

        createHeader(value)

        Return speichern()


    End Function

    Private Sub createHeader(ByVal value As Datenmodel.Lagerung.Auslagerungen.Auslagerung)

        x = xStart

        y += 20

        drawString("Transportdokument", H1, Nothing)

        y = y + H1.Height + 20

        drawTitel("Empfänger")
        ' False suppresses the underline; the later fields keep the default and get a 150-point
        ' underline.
        drawInhalt(value.Empfaenger.Name, False)
        drawInhalt(value.Empfaenger.Kontakt.Strasse, False)
        drawInhalt(value.Empfaenger.Kontakt.PLZ & " " & value.Empfaenger.Kontakt.Ort, False)

        y += 5

        drawTitel("Datum")
        drawInhalt(value.Datum, False)

        drawTitel("Ware")
        drawInhalt(value.Menge & " " & value.LagerNutzung.LagerZelle.LagerEinheit.Name & " " & value.LagerNutzung.Produktname, False)

        drawTitel("Spediteur")
        drawInhalt(value.Spedition)

        drawTitel("Fahrer")
        drawInhalt(value.Fahrer)

        drawTitel("Transportfahrzeug")
        drawInhalt(value.Fahrzeug)

        drawTitel("Kennzeichen")
        drawInhalt(value.Kennzeichen)

        drawTitel("Verladetag")
        ' Dates are drawn directly, so y is advanced here by hand with the same spacing that
        ' drawInhalt uses.
        drawDatum(value.VerladeTag, False, x + 80, y, T1, Nothing)
        drawLine(x + 80, T1)

        y = y + T1.Height + 9

        drawTitel("Verladeort")
        drawInhalt(value.Verladeort)

        drawTitel("Entladetag")
        drawDatum(value.EntladeTag, False, x + 80, y, T1, Nothing)
        drawLine(x + 80, T1)

        y = y + T1.Height + 9

        drawTitel("Entladeort")
        drawInhalt(value.Entladeort)

        y += 40

        drawStringPushY("Angaben zu den letzten drei Fahrzeugverwendungen", H2, Nothing)

        y += 10

        ' In the header row, produkt and nass are set so the nass column shows the heading "Nass",
        ' and no underlines are drawn.
        drawFahrzeugverwendung("", "Produkt", True, "Reinigung", "Desinfektion", True)
        ' The ?. operator passes Nothing when no Reinigung is set, instead of throwing.
        drawFahrzeugverwendung("1.", value.Vorladung1, value.Nass1, value.Reinigung1?.Name, value.Desinfekt1, False)
        drawFahrzeugverwendung("2.", value.Vorladung2, value.Nass2, value.Reinigung2?.Name, value.Desinfekt2, False)
        drawFahrzeugverwendung("3.", value.Vorladung3, value.Nass3, value.Reinigung3?.Name, value.Desinfekt3, False)

    End Sub

    Private Sub drawFahrzeugverwendung(ByVal nummer As String, ByVal produkt As String, ByVal nass As Boolean, ByVal reinigung As String, ByVal desinfektion As String, ByVal header As Boolean)

        Dim Font As PdfSharp.Drawing.XFont
        Dim line As Integer

        If header = True Then
            Font = H2
        Else
            Font = T1
        End If


        x = xStart

        drawString(nummer, Font, Nothing)

        x += 20

        drawString(produkt, Font, Nothing)

        If header = False Then
            drawLine(x, Font)
        End If

        x += 160

        ' Wet or dry is shown only when a product is given.
        If produkt IsNot Nothing Then
            If nass = True Then
                drawString("Nass", Font, Nothing)
            Else
                drawString("Trocken", Font, Nothing)
            End If
        End If

        If header = False Then
            drawLine(x, Font, 40)
        End If

        x += 50

        drawString(reinigung, Font, Nothing)
        If header = False Then
            drawLine(x, Font, 90)
        End If

        x += 100

        ' The return value sets how many underlines follow: the loop draws one and lowers the
        ' value by the T1 height on each pass. For example, 30 with a T1 height of 12 gives three
        ' lines, and y grows by 36. A zero becomes 1, so at least one line is drawn.
        line = drawString(desinfektion, x, y, CInt(page.Width.Point - x - 20), False, Font, Nothing)
        If line = 0 Then line = 1

        Do While line > 0
            If header = False Then
                drawLine(x, Font, CInt(page.Width.Point - x - 20))
            End If
            line -= CInt(T1.Height)
            y += CInt(T1.Height)
        Loop

        y += 9

    End Sub

    Private Sub drawTitel(ByVal text As String)

        drawString(text & ":", T1, Nothing)

    End Sub

    Private Sub drawInhalt(ByVal text As String, Optional ByVal line As Boolean = True)

        drawString(text, x + 80, y, T1, Nothing)

        If line = True Then
            drawLine(x + 80, T1)
        End If

        y = y + T1.Height + 9

    End Sub

    Private Sub drawLine(ByVal x As Integer, ByVal font As PdfSharp.Drawing.XFont, Optional ByVal lenth As Integer = 150)

        ' The x parameter hides the field x, and the line sits at the current y plus the font
        ' height.
        gfx.DrawLine(penBlack, New PdfSharp.Drawing.XPoint(x, y + font.Height), New PdfSharp.Drawing.XPoint(x + lenth, y + font.Height))

    End Sub

End Class
