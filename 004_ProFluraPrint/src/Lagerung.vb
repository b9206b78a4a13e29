' Produces a PDF storage log for one storage usage of a cell. The log has the farm block, a
' centred title, and the store, cell, capacity and product. Below that comes a date-sorted table
' of the usage's non-deleted storage actions. Each row shows the date, a type name from
' `getLagerAktionsTypName` and a detail text from `getLagerText`. `getLagerText` picks the wording
' from the action's runtime type. The rows are enclosed in a rounded frame, which is closed and
' restarted whenever a page break occurs. The usage passed to `Create` is kept so transfers can be
' shown as outgoing or incoming.
Imports System.Collections.ObjectModel
Imports Datenmodel
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Betriebsmittel.WDZuAbgaengeMengen
Imports Datenmodel.Betriebsmittel.ZuAbgaengeMengen
Imports Datenmodel.GrundDaten.Betriebe
Imports Datenmodel.Lagerung
Imports Datenmodel.Lagerung.Auslagerungen
Imports Datenmodel.Lagerung.Einlagerungen
Imports Datenmodel.Lagerung.LagerAktionen
Imports Datenmodel.Lagerung.LagerAktionMaster
Imports Datenmodel.Lagerung.LagerBehandlungen
Imports Datenmodel.Lagerung.LagerBelueftungen
Imports Datenmodel.Lagerung.LagerKontrollen
Imports Datenmodel.Lagerung.LagerNutzungen
Imports Datenmodel.Lagerung.LagerReinigungen
Imports Datenmodel.Lagerung.LagerSchaedlinge
Imports Datenmodel.Lagerung.LagerVorfaelle
Imports Datenmodel.Lagerung.LagerZellen
Imports Datenmodel.Lagerung.Umlagerungen
Imports Datenmodel.Stammdaten.StammdatenMaster

Public Class Lagerung
    Inherits MasterPDF

    ''' <summary>
    ''' Set by Create before any rows are drawn, since getLagerText compares transfers against it.
    ''' </summary>
    Dim aktuelleNutzung As LagerNutzung

    Sub New(Dateiname As String)
        init(Dateiname, False)

    End Sub


    Public Function Create(nutzung As LagerNutzung) As String
        createPage()
        Me.aktuelleNutzung = nutzung
        createBetrieb(nutzung.LagerZelle.Lager.Betrieb)
        y += 20
        createHeader(nutzung)
        y += 20

        createBuchungen(nutzung.LagerAktionsListe)
        Return speichern()

    End Function

    Private Sub createHeader(nutzung As LagerNutzung)


        x = xStart
        ' Centred by subtracting the measured title width from the page width and halving it.
        drawString("Lagerdokumentation", (page.Width.Point - getTextlaenge("Lagerdokumentation", H1)) / 2, y, H1)
        y += H1.Height + 10
        ' The label is drawn without moving y, so the value drawn 60 points right shares its line
        ' before y advances.
        drawString("Lager:", H2)
        drawStringPushY(nutzung.LagerZelle.Lager.Name, x + 60, y, H2)
        drawString("Zelle:", H2)
        drawStringPushY(nutzung.LagerZelle.Name, x + 60, y, H2)
        drawString("Kapazität:", H2)
        drawStringPushY(nutzung.LagerZelle.Kapazitaet & " " & nutzung.LagerZelle.LagerEinheit.Name, x + 60, y, H2)
        drawString("Produkt:", H2)
        drawStringPushY(nutzung.Produktname, x + 60, y, H2)


    End Sub

    Private Sub createBuchungen(LagerAktionsListe As ObservableCollection(Of LagerAktionMaster))


        x = xStart

        ' Without actions, or when all are deleted, neither the column headings nor a frame are
        ' drawn.
        If LagerAktionsListe Is Nothing Then
            Exit Sub
        End If
        Dim ToPrint As New List(Of LagerAktionMaster)

        For Each Aktion In LagerAktionsListe
            If Not Aktion.geloescht Then
                ToPrint.Add(Aktion)
            End If
        Next

        If ToPrint.Count = 0 Then
            Exit Sub
        End If
        ' Rows are printed chronologically regardless of collection order.
        ToPrint.Sort(Function(a, b) a.Datum.CompareTo(b.Datum))
        drawString("Datum", x + 7, y, H2)
        drawString("Maßnahme", x + 60, y, H2)
        y += H2.Height
        ' ypos marks the top of the current frame and is reset on each new page.
        Dim ypos = y
        For Each Aktion In ToPrint
            If Aktion.geloescht Then
                Continue For
            End If
            ' Near the page bottom, the frame for the rows so far is closed, a new page is
            ' started and a new frame begins there.
            If y > page.Height.Point - 50 Then
                ' The frame runs from 15 above the first row to 5 below the last and reaches the
                ' right margin, e.g. ypos 200 and y 500 give top 185 and height 320.
                gfx.DrawRoundedRectangle(penBlack, New PdfSharp.Drawing.XRect(x, ypos - 15, page.Width.Point - 20 - x, y - ypos + 20), New PdfSharp.Drawing.XSize(5, 5))
                createPage()
                y += 15
                ypos = y
            End If
            drawString(Aktion.Datum, x + 7, y)
            drawString(getLagerAktionsTypName(Aktion.AktionsTyp), x + 60, y)
            ' The detail text wraps within the width left up to the right margin, and y advances
            ' by its height so the next row starts below it.
            drawStringPushY(getLagerText(Aktion),
                            x + 120,
                            y,
                            page.Width.Point - 20 - x - 120,
                            False)


        Next
        ' Closes the frame for the rows on the last page.
        gfx.DrawRoundedRectangle(penBlack, New PdfSharp.Drawing.XRect(x, ypos - 15, page.Width.Point - 20 - x, y - ypos + 20), New PdfSharp.Drawing.XSize(5, 5))

    End Sub

    ''' <summary>
    ''' Types not listed get an empty name, leaving that cell blank.
    ''' </summary>
    Private Function getLagerAktionsTypName(type As LagerAktionsTyp) As String
        Select Case type
            Case LagerAktionsTyp.Reinigung
                Return "Reinigung"
            Case LagerAktionsTyp.Einlagerung
                Return "Einlagerung"
            Case LagerAktionsTyp.Kontrolle
                Return "Kontrolle"

            Case LagerAktionsTyp.Behandlung
                Return "Behandlung"

            Case LagerAktionsTyp.Vorfall
                Return "Vorfall"

            Case LagerAktionsTyp.Luft
                Return "Belüftung"

            Case LagerAktionsTyp.Auslagerung
                Return "Auslagerung"

            Case LagerAktionsTyp.Schädling
                Return "Schädlinge"

            Case LagerAktionsTyp.Umlagerung
                Return "Umlagerung"

            Case Else

                Return ""

        End Select

    End Function

    ''' <summary>
    ''' Each check runs only while the text is still Nothing, so the first matching type wins.
    ''' </summary>
    Private Function getLagerText(aktion As LagerAktionMaster) As String
        Dim aktionText As String

        ' The cleaning text stays Nothing when the action is of another type or has no procedure
        ' or name; the cleaning action then ends as "".
        aktionText = TryCast(aktion, LagerReinigung)?.Reinigungsverfahren?.Name

        If aktionText Is Nothing AndAlso TypeOf aktion Is Einlagerung Then
            Dim wAktion As Einlagerung = CType(aktion, Einlagerung)
            aktionText = wAktion.Menge.ToString & " " & wAktion.LagerNutzung.LagerZelle.LagerEinheit.Name & " " & wAktion.LagerNutzung.Produktname

        End If

        If aktionText Is Nothing AndAlso TypeOf aktion Is LagerKontrolle Then
            Dim wAktion As LagerKontrolle = CType(aktion, LagerKontrolle)

            ' A control always yields a string, starting empty when no temperature is set; each
            ' other reading is appended only if present.
            aktionText = If(wAktion.Temperatur IsNot Nothing, "Temperatur: " & wAktion.Temperatur & "°C", "")

            If wAktion.Feuchte IsNot Nothing Then
                aktionText += "    Feuchte: " & wAktion.Feuchte & "%"
            End If
            If wAktion.CO2Gehalt IsNot Nothing Then
                aktionText += "    CO2 Gehalt: " & wAktion.CO2Gehalt & "%"
            End If
            If wAktion.O2Gehalt IsNot Nothing Then
                aktionText += "   O2 Gehalt: " & wAktion.O2Gehalt & "%"
            End If
            If wAktion.Bemerkung IsNot Nothing Then
                aktionText += "    Bemerkung: " & wAktion.Bemerkung
            End If
        End If

        If aktionText Is Nothing AndAlso TypeOf aktion Is LagerBehandlung Then
            Dim wAktion As LagerBehandlung = CType(aktion, LagerBehandlung)
            aktionText = wAktion.Menge & " " & CType(wAktion.Mittel.DosierEH, StammdatenElement).Name & " " & wAktion.Mittel.Name
            If wAktion.Grund IsNot Nothing Then
                aktionText += "    Grund: " & wAktion.Grund
            End If
        End If

        If aktionText Is Nothing AndAlso TypeOf aktion Is LagerVorfall Then
            Dim wAktion As LagerVorfall = CType(aktion, LagerVorfall)
            aktionText = "Vorfall: " & wAktion.Vorfall & "    Auswirkung: " & wAktion.Auswirkung

        End If

        If aktionText Is Nothing AndAlso TypeOf aktion Is LagerBelueftung Then
            Dim wAktion As LagerBelueftung = CType(aktion, LagerBelueftung)

            aktionText = "Dauer: " & wAktion.Dauer & " h" &
                         "    Zuluft-Temperatur: " & wAktion.ATemperatur & "°C" &
                         "    Produkt-Temperatur: " & wAktion.PTemperatur & "°C"

        End If

        If aktionText Is Nothing AndAlso TypeOf aktion Is Auslagerung Then
            Dim wAktion As Auslagerung = CType(aktion, Auslagerung)
            aktionText = wAktion.Menge.ToString & " " & wAktion.LagerNutzung.LagerZelle.LagerEinheit.Name & " " & wAktion.LagerNutzung.Produktname

        End If

        If aktionText Is Nothing AndAlso TypeOf aktion Is LagerSchaedling Then
            Dim wAktion As LagerSchaedling = CType(aktion, LagerSchaedling)

            ' With infestation and a measure, the text reads "Befall: Ja -> " followed by the
            ' measure.
            If wAktion.Befall Then
                aktionText = "Befall: Ja "
                If Not String.IsNullOrWhiteSpace(wAktion.Massnahme) Then
                    aktionText += "-> " & wAktion.Massnahme
                End If
            Else
                aktionText = "kein Befall"

            End If

        End If

        If aktionText Is Nothing AndAlso TypeOf aktion Is Umlagerung Then
            Dim wAktion As Umlagerung = CType(aktion, Umlagerung)
            ' A transfer owned by this usage is shown as outgoing to the target cell; otherwise
            ' this usage received it and the source cell is shown. In both cases the unit and
            ' product come from the source usage.
            If wAktion.LagerNutzung Is aktuelleNutzung Then
                'gestartet
                aktionText = "Ausgang -> " & wAktion.ZielLager.LagerZelle.Lager.Name & "/" & wAktion.ZielLager.LagerZelle.Name & ": " & wAktion.Menge.ToString & " " & wAktion.LagerNutzung.LagerZelle.LagerEinheit.Name & " " & wAktion.LagerNutzung.Produktname
            Else
                'empfangen
                aktionText = "Eingang <- " & wAktion.LagerNutzung.LagerZelle.Lager.Name & "/" & wAktion.LagerNutzung.LagerZelle.Name & ": " & wAktion.Menge.ToString & " " & wAktion.LagerNutzung.LagerZelle.LagerEinheit.Name & " " & wAktion.LagerNutzung.Produktname

            End If
        End If

        ' Types matching no branch give an empty detail text.
        Return If(aktionText, "")
    End Function


End Class
