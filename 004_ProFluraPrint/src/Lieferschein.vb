' Draws a one-page PDF delivery or acceptance record for a single fertiliser booking. create
' stores the booking, picks each nutrient content from the booking or falls back to the
' fertiliser's value, then calls the section methods in a fixed order. Every section draws at the
' shared x/y cursor inherited from MasterPDF and moves it on, so that order sets the layout. The
' zugang flag swaps the roles of supplier and recipient and picks the document title.
Imports Datenmodel
Imports Datenmodel.Betriebsmittel
Imports PdfSharp.Drawing
Imports Datenmodel.Stuff

Public Class Lieferschein
    Inherits MasterPDF

    ''' <summary>
    ''' Set by create and read by every section method, so the sections are only meaningful after
    ''' create has filled these fields.
    ''' </summary>
    Dim buchung As WDZuAbgaengeMengen.WdZuAbgangMenge
    Dim mittel As WirtschaftsDuenger
    Dim zugang As Boolean
    Dim NGehalt As Double
    Dim NH4Gehalt As Double
    Dim PGehalt As Double
    Dim KGehalt As Double
    Dim NOrgGehalt As Double

    Sub New(Dateiname As String)
        init(Dateiname, True)
    End Sub


    ''' <summary>
    ''' Returns an empty string and draws nothing for a missing booking; otherwise it returns what
    ''' speichern returns. The CType cast throws if the booking's Mittel is not a
    ''' WirtschaftsDuenger.
    ''' </summary>
    Public Function create(buchung As WDZuAbgaengeMengen.WdZuAbgangMenge, zugang As Boolean) As String
        If buchung Is Nothing Then Return ""
        Me.buchung = buchung
        mittel = CType(buchung.Mittel, WirtschaftsDuenger)
        Me.zugang = zugang

        ' The booking's own value overrides the fertiliser default.
        NGehalt = If(buchung.NGehalt, mittel.NGehalt)
        PGehalt = If(buchung.PGehalt, mittel.PGehalt)
        KGehalt = If(buchung.KGehalt, mittel.KGehalt)
        ' NOrgGehalt comes from NTier and is later used as a percentage of total N, not as kg per
        ' unit.
        NOrgGehalt = If(buchung.NTier, mittel.NTier)
        NH4Gehalt = If(buchung.NH4Gehalt, mittel.NH4Gehalt)

        ' Sections must run in this order because each one starts at the y left by the one before.
        createPage()
        ' On an acceptance (zugang True) the Aufnehmer is passed here and the Lieferant is printed
        ' below as counterparty; on a delivery the two are swapped.
        createBetrieb(If(zugang, buchung.Aufnehmer, buchung.Lieferant))
        createHead()
        createAdressinfos(If(zugang, buchung.Lieferant, buchung.Aufnehmer), False)
        ' With no Transporteur, the ?. chains print a heading with empty lines.
        createAdressinfos(buchung.Transporteur, True)
        createTabelle()
        createNaehrstoffmenge()
        createKommentar()
        createHinweise()
        Return speichern()
    End Function

    Private Sub createHead()
        x = xStart
        drawStringPushY("Aufzeichnung über Wirtschaftsdüngerlieferung", x + 130, y, H1)
        drawStringPushY("nach §3 der Verbringungsverordnung", x + 190, y, H2)
        y += 10
        drawStringPushY(If(zugang, "Annahmeschein", "Lieferschein"), x, y, H1)
        y += 10
    End Sub

    Private Sub createAdressinfos(betrieb As GrundDaten.Betriebe.Betrieb, befoerderer As Boolean)
        x = xStart
        ' Drawn without advancing y, so the Kennung sits on the same line as the role heading,
        ' offset by 200.
        drawString(betrieb?.Kennung, x + 200, y, F1)
        drawStringPushY(If(befoerderer, "Beförderer", If(zugang, "Lieferant", "Empfänger")), x, y, H2)
        drawStringPushY(betrieb?.Name, F1)
        drawStringPushY(betrieb?.Kontakt?.Strasse, F1)
        ' A missing Kontakt still yields a line holding just the space.
        drawStringPushY(betrieb?.Kontakt?.PLZ & " " & betrieb?.Kontakt?.Ort, F1)
        y += 10
    End Sub

    Private Sub createTabelle()
        x = xStart
        ' Headers are drawn at y and values at tempY, one font height plus 5 lower, with the rule
        ' just above the values.
        Dim tempY As Integer = y + F1.Height + 5
        gfx.DrawLine(penBlack, x, tempY - 2, page.Width.Point - 20, tempY - 2)

        drawString("Datum", x, y)
        drawDatum(New Date?(buchung.Datum), False, x, tempY)
        x += 50

        drawString("Menge", x, y)
        drawString(buchung.Menge.ToString & " " & buchung.Mittel.DosierEH.Name, x, tempY)
        x += 40
        drawString("Bezeichnung", x, y)
        drawString(buchung.Mittel.Name, x, tempY)
        x += 175

        drawString("TS", x, y)
        ' Dry matter uses the booking's TS when set, else the fertiliser's.
        drawString((If(buchung.TS, mittel.TS)).ToString & " %", x, tempY)
        x += 45

        drawString("N", x, y)
        drawString(NGehalt.ToString & " kg/" & mittel.DosierEH.Name, x, tempY)
        x += 45

        drawString("NH4", x, y)
        ' The NH4 header is always drawn, but its value only when positive.
        If NH4Gehalt > 0 Then drawString(NH4Gehalt.ToString & " kg/" & mittel.DosierEH.Name, x, tempY)
        x += 45

        drawString("P2O5", x, y)
        drawString(PGehalt.ToString & " kg/" & mittel.DosierEH.Name, x, tempY)
        x += 45

        drawString("K2O", x, y)
        drawString(KGehalt.ToString & " kg/" & mittel.DosierEH.Name, x, tempY)
        x += 45

        drawString("N-org", x, y)
        drawString(NOrgGehalt.ToString & " %", x, tempY)


        ' Moves y below the value row so later sections start under the table.
        y = tempY + F1.Height + 5
        drawString("Inhaltsstoffe gem. Analyse/Standardwerte", 380, y)
        y += 30
    End Sub

    Private Sub createNaehrstoffmenge()
        ' A fixed x places the 250-wide box; the vertical line splits it into two equal halves.
        x = 185
        drawStringPushY("Nährstoffmenge in der Gesamtlieferung", H1)
        y += 5
        Dim w As Integer = 250
        Dim h As Integer = 50
        gfx.DrawRoundedRectangle(penBlack, New XRect(x, y, w, h), New XSize(5, 5))
        gfx.DrawLine(penBlack, x + w / 2.0, y, x + w / 2.0, y + h)
        x += 5
        y += 5
        drawString("Gesamt-N", H3)
        drawString("davon N aus tier. Herkunft", x + w / 2.0, y, H3)
        y += F1.Height
        ' With Menge 20 and NGehalt 4 this prints 80 kg; with NOrgGehalt 60 the next line prints
        ' 20*4*60/100 = 48 kg.
        drawString(round(buchung.Menge * NGehalt, 0).ToString & " kg", H1)
        drawString(round(buchung.Menge * NGehalt * NOrgGehalt / 100.0, 0).ToString & " kg", x + w / 2.0, y, H1)
        y += h + 20
    End Sub


    Private Sub createKommentar()
        x = xStart
        drawString("Ergänzende Angaben:")
        drawStringPushY(If(String.IsNullOrWhiteSpace(buchung.Kommentar), "keine", buchung.Kommentar), x + 75, y)
        ' The extra lines appear only when the business id equals this constant, the supplier is
        ' not the same object as the current business, and the fertiliser's reference type is not
        ' IstGaerrest.
        If DModell.BetriebsId = 13808 AndAlso buchung.Lieferant IsNot DModell.AktuellerBetrieb AndAlso Not mittel.ReferenzTyp.IstGaerrest Then
            y += 10
            drawStringPushY("Nachhaltig produzierte Biomasse nach EU-REDcert-555-07102401", H3)
            drawStringPushY("THG-Wert: E= - 104,66 g CO2 Äq MJ")
            drawStringPushY("Entstehungsland Deutschland")
        End If
        y += 20
    End Sub

    Private Sub createHinweise()
        x = xStart
        Dim u As Integer = x + 10
        drawStringPushY("Hinweise zur sachgerechten Anwendung", H3)
        drawStringPushY("Vom Gesamtstickstoff sind 60 % sofort pflanzenverfügbar. 40 % des Stickstoffs liegen in organischer Bindung vor und werden erst durch mikrobielle Umsetzung pflanzenverfügbar. Phosphat und Kalium können in der Fruchtfolge zu 100 % angesetzt werden.", x, y, page.Width.Point - x - 20, False)
        y += 10
        drawStringPushY("Weitere Vorschriften", H3)
        drawStringPushY("Bei der Aufbringung auf landwirtschaftliche Flächen sind Anwendungs- und Mengenbeschränkungen aus düngemittelrechtlichen Vorschriften (DüV) zu beachten. Auf weitere düngemittel-, abfall- und wasserrechtliche Vorschriften wird  verwiesen.", x, y, page.Width.Point - x - 20, False)
        y += 10
        ' drawStringPushX chains the three pieces on one line, with the number in H3.
        drawStringPushX("Nach der Ausbringung auf Grünland zur Futtergewinnung ist vor der Nutzung eine Wartezeit von ", Nothing)
        drawStringPushX("21", H3)
        drawStringPushX(" Tagen einzuhalten.", Nothing)

        x = xStart
        ' Signature lines sit at a fixed 80 points above the page bottom, regardless of where the
        ' text above ended.
        y = page.Height.Point - 80
        Dim gap As Integer = 10
        ' Three equal widths with two gaps: for a page width of 595 and xStart 20, (595-40-20)/3 =
        ' 178.33, stored as 178.
        Dim w As Integer = (page.Width.Point - x * 2 - gap * 2) / 3
        gfx.DrawLine(penBlack, x, y, x + w, y)
        drawString("Unterschrift Empfänger", x, y + 3)
        x += w + gap
        gfx.DrawLine(penBlack, x, y, x + w, y)
        drawString("Unterschrift Transporteuer", x, y + 3)
        x += w + gap
        gfx.DrawLine(penBlack, x, y, x + w, y)
        drawString("Unterschrift Lieferant", x, y + 3)

        x = xStart
        ' The footer sits 30 points below the signature lines and spans the page between both
        ' margins.
        y = page.Height.Point - 50
        drawString("Die Aufzeichnungen sind nach der Verbringungsverordnung für drei Jahre ab dem Datum der Abgabe bzw. Aufnahme aufzubewahren.", x, y, page.Width.Point - x * 2, False, H3)
    End Sub

End Class
