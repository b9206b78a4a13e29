' Builds a PDF report of one year's organic nitrogen and farm-manure balance for the current farm,
' using the drawing state inherited from MasterPDF. Create sets up the page and farm block, then
' DungFlaeche draws the area and per-hectare table, a rule separates it, and Dunginfo draws the
' nutrient balance. Every helper draws at the shared x/y cursor and then advances y, so the order
' of calls fixes the vertical layout. Headers and rows share the offsets x+400, x+450 and x+500,
' so the figures line up under N, P2O5 and K2O.
Imports System.Drawing
Imports PdfSharp.Drawing

Public Class OrgDungJahr
    Inherits MasterPDF

    ''' <summary>
    ''' Only forwards the file name to the inherited init; nothing is drawn until Create runs.
    ''' </summary>
    Public Sub New(Dateiname As String)
        init(Dateiname, False)
    End Sub

    ''' <summary>
    ''' Returns whatever string speichern produces, after both sections have been drawn on the page.
    ''' </summary>
    Public Function Create(JDung As Datenmodel.SharedTypes.DungJahr.VmJahresDungMengen) As String
        createPage()
        createBetrieb(DModell.AktuellerBetrieb)
        DungFlaeche(JDung)

        ' The rule sits at y + F1.Height + 3, below the last row of the area table, and ends 20
        ' points short of the right page edge; y then moves past it so Dunginfo starts lower.
        Dim YLinie = y + F1.Height + 5
        gfx.DrawLine(penBlack, x, YLinie - 2, page.Width.Point - 20, YLinie - 2)
        y += H3.Height + 10

        Dunginfo(JDung)

        Return speichern()
    End Function

    Public Sub DungFlaeche(JDung As Datenmodel.SharedTypes.DungJahr.VmJahresDungMengen)
        x = xStart
        ' Centres the title by subtracting its measured H1 width from the page width and halving
        ' the rest.
        drawString("N-Organisch " & JDung.Jahr, (page.Width.Point - getTextlaenge("N-Organisch " & JDung.Jahr, H1)) / 2, y, H1)
        y += H1.Height + 10


        Dim YLinie = y + F1.Height + 5

        ' Kopfzeile
        drawString("ha", x + 200, y, True, H3)
        drawString("Betriebsdurchschnitt", x + 280, y, H3)
        drawString("kg/ha", x + 500, y, True, H3)
        y += H3.Height + 10

        ' All three sums use the same filter: visible fields of this harvest year, belonging to
        ' the current farm by reference, with NutzNummer 0 and a main crop whose category key is
        ' not "X". AndAlso short-circuits, so the Hauptkultur test runs before the category is
        ' read. An empty selection gives 0.
        Dim DFlaeche As Double = (From S In DModell.Grunddaten.Schlaege.SchlagListe.Values
                                  Where S.Anzeigen = True AndAlso
                                  S.Erntejahr = JDung.Jahr AndAlso
                                  S.Betrieb Is DModell.AktuellerBetrieb AndAlso
                                  S.NutzNummer = 0 AndAlso
                                  S.Hauptkultur IsNot Nothing AndAlso
                                  S.Hauptkultur.Kulturgruppe.KulturKategorie.Key <> "X").Sum(Function(S) S.Flaeche)
        Dim GFlaeche As Double = (From S In DModell.Grunddaten.Schlaege.SchlagListe.Values
                                  Where S.Anzeigen = True AndAlso
                                  S.Erntejahr = JDung.Jahr AndAlso
                                  S.Betrieb Is DModell.AktuellerBetrieb AndAlso
                                  S.NutzNummer = 0 AndAlso
                                  S.Hauptkultur IsNot Nothing AndAlso
                                  S.Hauptkultur.Kulturgruppe.KulturKategorie.Key <> "X").Sum(Function(S) S.GuelleVerbot)
        Dim DuFlaeche As Double = (From S In DModell.Grunddaten.Schlaege.SchlagListe.Values
                                   Where S.Anzeigen = True AndAlso
                                   S.Erntejahr = JDung.Jahr AndAlso
                                   S.Betrieb Is DModell.AktuellerBetrieb AndAlso
                                   S.NutzNummer = 0 AndAlso
                                   S.Hauptkultur IsNot Nothing AndAlso
                                   S.Hauptkultur.Kulturgruppe.KulturKategorie.Key <> "X").Sum(Function(S) S.DuenegeVerbot)

        ' Allgemeinflächen abziehen
        DFlaeche -= DuFlaeche

        ' DFlaeche is already net of the fertilizer-banned area here. When it reaches 0, the
        ' averages are shown as 0. Example:
        ' 1200 kg N applied plus 300 kg grazing over 30 ha gives 50.0 kg/ha.
        Dim D_R As Double = If(DFlaeche <> 0, (JDung.Ausgberacht.N + JDung.Weide.N) / DFlaeche, 0)
        ' Planned N only; for example, 600 kg planned over the same 30 ha gives 20.0 kg/ha.
        Dim D_P As Double = If(DFlaeche <> 0, JDung.Geplant.N / DFlaeche, 0)
        ' Applied, planned and grazing N together; with the figures above, (1200 + 600 + 300) / 30
        ' gives 70.0 kg/ha.
        Dim D_ges As Double = If(DFlaeche <> 0, (JDung.Ausgberacht.N + JDung.Geplant.N + JDung.Weide.N) / DFlaeche, 0)


        drawString("Düngefläche", x + 40, y)
        ' Areas print with two decimals and averages with one, at the same offsets and flag as the
        ' "ha" and "kg/ha" header labels.
        drawString(DFlaeche.ToString("0.00"), x + 200, y, True)
        drawString("Real", x + 280, y)
        drawString(D_R.ToString("0.0"), x + 500, y, True, H3)
        y += H3.Height + 3
        drawString("Gülleverbotsfläche", x + 40, y)
        drawString(GFlaeche.ToString("0.00"), x + 200, y, True)
        drawString("Planung", x + 280, y)
        drawString(D_P.ToString("0.0"), x + 500, y, True, H3)
        y += H3.Height + 3
        drawString("Düngeverbotsfläche", x + 40, y)
        drawString(DuFlaeche.ToString("0.00"), x + 200, y, True)
        drawString("Real + Planung", x + 280, y)
        drawString(D_ges.ToString("0.0"), x + 500, y, True, H3)
        y += H3.Height + 8


    End Sub

    ''' <summary>
    ''' Each source section prints either a single zero total row when it is empty, or a heading,
    ''' detail rows and a total row. The detail rows pass 0 for N, P and K, so nutrient figures
    ''' appear only in total rows.
    ''' </summary>
    Private Sub Dunginfo(JDung As Datenmodel.SharedTypes.DungJahr.VmJahresDungMengen)
        ' Kopfzeile

        y += 5

        Dim Jahr As Integer = JDung.Jahr
        createHeader(Jahr)

        ' The choice rests on N alone, so a year with N of 0 prints zeros even if its P and K are
        ' not zero.
        If JDung.JahresAnfall.N = 0 Then
            createSaldoRow("Nährstoffanfall im Betrieb", 0, 0, 0)
        Else
            createSectionHedader("Nährstoffanfall im Betrieb")


            ' Animal stocks of the current farm and year that are not marked deleted; each prints
            ' only its head count in "St.".
            Dim TListe As IEnumerable(Of Datenmodel.GrundDaten.Tierbestandsdaten.Tierbestand) = (From T In DModell.Grunddaten.Tierbestand.Tierbestandsliste.Values
                                                                                                 Where T.Betrieb Is DModell.AktuellerBetrieb _
                                                                                          AndAlso T.Jahr = Jahr _
                                                                                          AndAlso T.geloescht = False)
            For Each T In TListe
                Dim TB = T.Tierart.DungInfo
                createDetailRow(T.Tierart.Name, "St.", T.Anzahl, 0, 0, 0)
            Next

            createSaldoRow("", JDung.JahresAnfall.N, JDung.JahresAnfall.P, JDung.JahresAnfall.K)
        End If

        If JDung.ZugangsListe.Count = 0 Then
            createSaldoRow("+ Aufnahme", 0, 0, 0)
        Else
            createSectionHedader("+ Aufnahme")
            For Each m In JDung.ZugangsListe
                createDetailRow(m.Mittel.Name, m.Mittel.DosierEH.Name, m.Menge, 0, 0, 0)
            Next
            createSaldoRow("", JDung.Aufnahme.N, JDung.Aufnahme.P, JDung.Aufnahme.K)
        End If

        If JDung.AbgangsListe.Count = 0 Then
            createSaldoRow("- Abgabe", 0, 0, 0)
        Else
            createSectionHedader("- Abgabe")
            For Each m In JDung.AbgangsListe
                createDetailRow(m.Mittel.Name, m.Mittel.DosierEH.Name, m.Menge, 0, 0, 0)
            Next
            createSaldoRow("", JDung.Abgabe.N, JDung.Abgabe.P, JDung.Abgabe.K)
        End If

        y += 3
        createSaldoRow("Verfügbar zur Ausbringung", JDung.Verfuegbar.N, JDung.Verfuegbar.P, JDung.Verfuegbar.K)

        y += 5
        createSaldoRow("Bereits ausgebracht", JDung.Ausgberacht.N, JDung.Ausgberacht.P, JDung.Ausgberacht.K)

        ' The grazing row appears only when WeideZeigen is set, but its N is always part of the
        ' Real and combined averages in DungFlaeche.
        If JDung.WeideZeigen = True Then createSaldoRow("Beweidung", JDung.Weide.N, JDung.Weide.P, JDung.Weide.K)

        y += 3
        createSaldoRow("geplant", JDung.Geplant.N, JDung.Geplant.P, JDung.Geplant.K)

        y += 5
        createSaldoRow("Saldo", JDung.Saldo.N, JDung.Saldo.P, JDung.Saldo.K)

    End Sub

    Private Sub createSectionHedader(Name As String)
        drawString(Name, T1)
        y += H3.Height + 3
    End Sub

    Private Sub createDetailRow(Name As String, Einheit As String, Menge As Double, N As Double, P As Double, K As Double)
        drawString(Name, x + 20, y)
        ' Zero or negative amounts leave the column blank. Math.Round rounds halves to even by
        ' default, so 2.25 prints as 2.2.
        If Menge > 0 Then drawString(Math.Round(Menge, 1).ToString, x + 320, y, True)
        drawString(Einheit, x + 325, y)
        If N > 0 Then drawString(Math.Round(N, 1).ToString, x + 400, y, True)
        If P > 0 Then drawString(Math.Round(P, 1).ToString, x + 450, y, True)
        If K > 0 Then drawString(Math.Round(K, 1).ToString, x + 500, y, True)

        y += H3.Height + 3
    End Sub

    Private Sub createSaldoRow(Name As String, N As Double, P As Double, K As Double)
        ' The name is drawn through the font-only overload, so its position comes from MasterPDF's
        ' drawString.
        drawString(Name, T1)
        ' Unlike detail rows, totals print even when zero or negative, with digit grouping; for
        ' example, 12345.67 becomes 12,345.7 under an English culture.
        drawString(N.ToString("#,##0.0"), x + 400, y, True)
        drawString(P.ToString("#,##0.0"), x + 450, y, True)
        drawString(K.ToString("#,##0.0"), x + 500, y, True)
        y += H3.Height + 3
    End Sub

    Private Sub createHeader(Jahr As Integer)

        ' Resets x to xStart so the column offsets below count from the left margin.
        x = xStart
        drawString("Jahressaldo Wirtschaftsdünger " & Jahr, (page.Width.Point - getTextlaenge("Jahressaldo Wirtschaftsdünger " & Jahr, H1)) / 2, y, H1)
        y += H1.Height + 10

        Dim YLinie = y + F1.Height + 5

        ' Kopfzeile
        drawString("Alle Werte in kg/Jahr", x, y, H3)
        drawString("N", x + 400, y, True, H3)
        drawString("P O", x + 450, y, True, H3)
        ' Draws the digits 2 and 5 five points lower in F3, in the gaps of "P O", so the label
        ' reads as P2O5.
        drawString("2       5", x + 452, y + 5, True, F3)
        drawString("K O", x + 500, y, True, H3)
        ' Draws the same lowered digit for "K O", making it K2O.
        drawString("2", x + 495, y + 5, True, F3)
        y += H3.Height + 10
    End Sub

End Class
