''' <summary>
''' Builds a livestock PDF from a list of Tierbestand records, with one page, the Betrieb and year
''' of the first record, a centred title with column headings, and one row per record. It returns
''' the result of speichern.
''' </summary>
Public Class Tierbestand
    Inherits ProFluraPrint.MasterPDF

    Public Sub New(ByVal Dateiname As String)

        MyBase.init(Dateiname, False)

    End Sub

    Public Function Create(ByVal TListe As List(Of Datenmodel.GrundDaten.Tierbestandsdaten.Tierbestand)) As String

        createPage()

        ' The list must hold at least one entry, because an empty list makes TListe(0) throw.
        createBetrieb(TListe(0).Betrieb)

        createHeader(TListe(0).Jahr)

        For Each element As Datenmodel.GrundDaten.Tierbestandsdaten.Tierbestand In TListe

            createTier(element)

        Next

        Return speichern()

    End Function

    Private Sub createHeader(ByVal Jahr As Integer)

        x = xStart

        ' Centres the title; for example, a page width of 595 and a text width of 195 give x =
        ' 200.
        drawString("Tierbestand " & Jahr, CType((page.Width.Point - getTextlaenge("Tierbestand " & Jahr, H1)) / 2, Integer), y, H1, Nothing)

        Dim lineY As Integer

        y = y + H1.Height + 10

        lineY = y + F1.Height + 5


        drawString("Tierart", x, y, H3, Nothing)
        drawString("Menge", x + 250, y, True, H3, Nothing)
        drawString("Weide", x + 400, y, H3, Nothing)

        gfx.DrawLine(penBlack, x, lineY - 2, page.Width.Point - 20, lineY - 2)


        y = y + H3.Height + 10

    End Sub

    Private Sub createTier(ByVal tier As Datenmodel.GrundDaten.Tierbestandsdaten.Tierbestand)

        ' A failing statement is skipped and the next one runs, so a row with a missing name is
        ' still drawn in part.
        On Error Resume Next

        drawString(tier.Tierart.Name, H3, Nothing)

        drawString(tier.Anzahl.ToString, x + 250, y, True, Nothing, Nothing)

        drawString(tier.Haltungsform.Name, x + 270, y)

        If tier.Weidetage > 0 Then

            drawString(tier.Weidetage, x + 400, y)
            drawString("Tage", x + 420, y)
            drawString(tier.Weidestunden, x + 450, y)
            drawString("h/Tag", x + 465, y)

        End If

        y = y + H3.Height + 3


    End Sub

End Class
