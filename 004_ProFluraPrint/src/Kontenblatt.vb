' Builds a PDF account sheet of the fertilizer movements of one farm between two dates, optionally
' limited to one partner farm. `create` gathers the displayed `WdZuAbgangMenge` entries and sorts
' them by date. It then prints an intake section (unless `NurAbgabe` is set), a delivery section,
' and a balance of intake minus delivery. The four running totals are shared state: each section
' resets them, `createBuchung` adds to them, and `createErgebnis` prints them. `create` saves the
' intake totals before the delivery section overwrites them. The column layout lives in
' `setPosition`, and `drawPosition` draws text at those columns.
Imports Datenmodel
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Betriebsmittel.WDZuAbgaengeMengen
Imports Datenmodel.Betriebsmittel.ZuAbgaengeMengen
Imports Datenmodel.GrundDaten.Betriebe

Public Class Kontenblatt
    Inherits MasterPDF

    Dim aktuellerBetrieb As Betrieb
    ''' <summary>
    ''' Nothing means movements with any partner are listed.
    ''' </summary>
    Dim partner As Betrieb
    Dim von As Date
    Dim bis As Date
    ''' <summary>
    ''' Filled once in create, then scanned separately by the intake and delivery sections.
    ''' </summary>
    Dim BewegungsListe As New List(Of ZuAbgangMenge)

    ''' <summary>
    ''' Running totals in kg for N, P2O5 and K2O, plus the summed quantity, for the section being
    ''' printed.
    ''' </summary>
    Dim NGehalt As Double
    Dim PGehalt As Double
    Dim KGehalt As Double
    Dim Menge As Double

    Sub New(Dateiname As String)
        init(Dateiname, False)

    End Sub

    Public Function create(betrieb As Betrieb, partner As Betrieb, von As Date, bis As Date, NurAbgabe As Boolean) As String
        Me.aktuellerBetrieb = betrieb


        ' A partner with an empty Id stands for "all partners", so no partner filter is applied.
        If partner.Id = Guid.Empty Then
            Me.partner = Nothing
        Else
            Me.partner = partner
        End If


        Me.von = von
        Me.bis = bis

        ' Only displayed entries of the fertilizer movement type are kept, which matches the
        ' parameter type of createBuchung.
        For Each eintrag In Daten.Instance.Betriebsmittel.ZuAbGaenge.BewegungsListe.Values
            If eintrag.Anzeigen AndAlso TypeOf eintrag Is WdZuAbgangMenge Then
                BewegungsListe.Add(eintrag)
            End If
        Next

        BewegungsListe.Sort(Function(a, b) a.Datum.CompareTo(b.Datum))

        createPage()
        createBetrieb(betrieb)
        If NurAbgabe = False Then
            createAufnahme()
        End If
        ' Intake totals are copied here because createAbgabe resets the fields. With NurAbgabe
        ' set, the fields are still at their initial zero, so the balance is the negated delivery
        ' total.
        Dim wNGehalt = NGehalt
        Dim wPGehalt = PGehalt
        Dim wKGehalt = KGehalt
        Dim wMenge As Double = Menge
        createAbgabe()
        ' Balance is intake minus delivery, e.g. 300 kg N received and 120 kg N delivered gives
        ' 180 kg.
        NGehalt = wNGehalt - NGehalt
        PGehalt = wPGehalt - PGehalt
        KGehalt = wKGehalt - KGehalt
        Menge = wMenge - Menge
        ' Drawn 15 points above y, into the gap that createAbgabe leaves after its totals.
        drawString("Saldo Zu- und Abgang", 45, y - 15, H1)
        createErgebnis()
        Return speichern()

    End Function

    Private Sub createAufnahme()

        createHeader("Aufnahme", True)
        NGehalt = 0
        PGehalt = 0
        KGehalt = 0
        Menge = 0

        For Each Buchung In BewegungsListe
            If Buchung.Aufnehmer Is aktuellerBetrieb Then
                ' Comparing Datum.Date against von and bis includes movements at any time on the
                ' bis day; the partner must be the supplier here.
                If (partner Is Nothing OrElse Buchung.Lieferant Is partner) AndAlso Buchung.Datum.Date >= von AndAlso Buchung.Datum.Date <= bis Then
                    createBuchung(Buchung, True)
                End If
            End If
        Next
        createErgebnis()

    End Sub

    Private Sub createAbgabe()
        createHeader("Abgabe", False)
        NGehalt = 0
        PGehalt = 0
        KGehalt = 0
        Menge = 0

        For Each Buchung In BewegungsListe
            If Buchung.Lieferant Is aktuellerBetrieb Then
                ' Mirror of the intake filter: the current farm is the supplier and the partner
                ' must be the receiver.
                If (partner Is Nothing OrElse Buchung.Aufnehmer Is partner) AndAlso Buchung.Datum.Date >= von AndAlso Buchung.Datum.Date <= bis Then
                    createBuchung(Buchung, False)
                End If
            End If
        Next
        createErgebnis()
        y += 20
    End Sub

    Private Sub createErgebnis()
        ' The rule spans only the right-hand nutrient columns above the totals; quantity is
        ' rounded to 1 decimal, nutrients to whole kg, all bold and right-aligned.
        gfx.DrawLine(penBlack, page.Width.Point - 20 - 130, y, page.Width.Point - 20, y)
        y += 3
        drawPosition(Stuff.Stuff.round(Menge, 1) & " m³(t)", 2, False, True)
        drawPosition(Stuff.Stuff.round(NGehalt, 0) & " kg", 7, False, True)
        drawPosition(Stuff.Stuff.round(PGehalt, 0) & " kg", 8, False, True)
        drawPosition(Stuff.Stuff.round(KGehalt, 0) & " kg", 9, False, True)

        y +=  F1.Height

    End Sub

    Private Sub createBuchung(buchung As WdZuAbgangMenge, lieferant As Boolean)

        ' Page break repeats the farm block but not the column header.
        If y > 750 Then
            createPage()
            createBetrieb(aktuellerBetrieb)

        End If


        ' Simulated entries and entries without a fertilizer add nothing to the totals and print
        ' no row.
        If buchung.Simuliert Then
            Exit Sub
        End If

        If buchung.Mittel Is Nothing Then
            Exit Sub
        End If

        Dim Betrieb2 As Betrieb = If(lieferant, buchung.Lieferant, buchung.Aufnehmer)
        Dim Mittel As WirtschaftsDuenger = buchung.Mittel
        Dim Einheit As String = buchung.Mittel?.DosierEH?.Name
        ' A content stored on the movement overrides the fertilizer's default content.
        Dim BuchungNGehalt As Double = If(buchung.NGehalt, Mittel.NGehalt)
        Dim BuchungPGehalt As Double = If(buchung.PGehalt, Mittel.PGehalt)
        Dim BuchungKGehalt As Double = If(buchung.KGehalt, Mittel.KGehalt)
        Dim TSAusgangsWert As Double
        TSAusgangsWert = If(Mittel.TS > 0, Mittel.TS, 0)
        Dim FuttermittelFaktor As Double = 1

        ' Nutrient contents are scaled by the ratio of the movement's dry matter to the
        ' fertilizer's: TS 6 against 8 gives 0.75, so 4 kg/m³ × 10 m³ yields 30 kg N.
        If buchung.TS.HasValue AndAlso buchung.TS.Value > 0 AndAlso TSAusgangsWert > 0 Then
            FuttermittelFaktor = buchung.TS.Value / TSAusgangsWert
        End If

        NGehalt += BuchungNGehalt * buchung.Menge * FuttermittelFaktor
        PGehalt += BuchungPGehalt * buchung.Menge * FuttermittelFaktor
        KGehalt += BuchungKGehalt * buchung.Menge * FuttermittelFaktor
        Menge += buchung.Menge

        ' Each movement takes two lines: per-unit contents first, then postal code, town and
        ' absolute kg.
        drawPosition(buchung.Datum, 1)
        drawPosition(buchung.Menge.ToString, 2, True)
        drawPosition(Einheit, 3)
        drawPosition(buchung.Mittel?.Name, 4)
        drawPosition(Betrieb2?.Name, 5)
        drawPosition((Stuff.Stuff.round(If(buchung.TS, TSAusgangsWert), 2) & " %"), 6)
        drawPosition((Stuff.Stuff.round(BuchungNGehalt * FuttermittelFaktor, 2) & " kg/" & Einheit), 7)
        drawPosition((Stuff.Stuff.round(BuchungPGehalt * FuttermittelFaktor, 2) & " kg/" & Einheit), 8)
        drawPosition((Stuff.Stuff.round(BuchungKGehalt * FuttermittelFaktor, 2) & " kg/" & Einheit), 9)
        y +=  F1.Height
        drawPosition(Betrieb2?.Kontakt?.PLZ & " " & Betrieb2?.Kontakt?.Ort,5)
        drawPosition(Stuff.Stuff.round(BuchungNGehalt * FuttermittelFaktor * buchung.Menge, 0) & " kg", 7)
        drawPosition(Stuff.Stuff.round(BuchungPGehalt * FuttermittelFaktor * buchung.Menge, 0) & " kg", 8)
        drawPosition(Stuff.Stuff.round(BuchungKGehalt * FuttermittelFaktor * buchung.Menge, 0) & " kg", 9)
        y +=  F1.Height + 8


    End Sub
    Private Sub createHeader(name As String, lieferant As Boolean)
        x = xStart
        drawStringPushY(name, H2)
        drawPosition("Datum", 1)
        drawPosition("Menge", 2)
        drawPosition("Material", 4)
        drawPosition(If(lieferant, "Lieferant", "Abnehmer"), 5)
        drawPosition("TS", 6)
        drawPosition("N", 7)
        drawPosition("P2O5", 8)
        drawPosition("K2O", 9)
        y +=  F1.Height + 3
        gfx.DrawLine(penBlack, 45, y, page.Width.Point - 20, y)
        y += 5

    End Sub

    ''' <summary>
    ''' Right-aligned text ends 5 points left of the next column's start.
    ''' </summary>
    Private Sub drawPosition(text As String, position As Integer, Optional rechtsbündig As Boolean = False, Optional fett As Boolean = False)
        setPosition(position)
        If rechtsbündig Then
            setPosition(position + 1)
            x -= 5
        End If
        drawString(text, x, y, rechtsbündig, If(fett, H3, F1))
    End Sub

    Private Sub drawPosition(text As Date, position As Integer)
        setPosition(position)
        drawDatum(text)
    End Sub

    ''' <summary>
    ''' Columns 1–5 are offsets from xStart, columns 6–9 are measured back from a 20-point right
    ''' margin; other numbers leave x at xStart.
    ''' </summary>
    Private Sub setPosition(position As Integer)
        x = xStart
        Select Case position
            Case 1
            Case 2
                x += 50
            Case 3
                x += 80
            Case 4
                x += 100
            Case 5
                x += 220
            Case 6
                x = page.Width.Point - 20 - 160
            Case 7
                x = page.Width.Point - 20 - 120
            Case 8
                x = page.Width.Point - 20 - 80
            Case 9
                x = page.Width.Point - 20 - 40
        End Select
    End Sub
End Class
