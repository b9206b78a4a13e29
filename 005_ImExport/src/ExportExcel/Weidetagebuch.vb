' Fills a late-bound worksheet, passed in as Object, with a grazing log for the current year,
' copying its colours from cells A6, K7 and N7 of an existing layout. BWeid selects the shown
' pasture bookings of that year. SetWorkBook writes the farm address to B2:B4 and groups every
' booking detail under each field it is assigned to. From row 10 on it writes, per field, a bold
' coloured header row, two rows per shown grazing period and a sum row built by
' AbschlussEintragen, with one blank row between fields.
Namespace ExportExcel
Friend Class Weidetagebuch
    Inherits ViewModelMaster
    ''' <summary>
    ''' The query runs lazily, so the year and the bookings are read when SetWorkBook enumerates it,
    ''' not when the object is built.
    ''' </summary>
    Friend BWeid As IEnumerable(Of Datenmodel.Buchen.Sammelbuchung) = DModell.Buchungen.Sammelbuchungen.SammelbuchungsListe.Values.Where(Function(BW) BW.FirstDate.Year = DModell.AktuellesJahr AndAlso BW.Anzeigen AndAlso BW.Bereich = Datenmodel.Buchen.BuchungsBereich.Weide AndAlso BW.Anzeigen)
    Public Sub New()
    End Sub

    Public Sub SetWorkBook(xWS As Object)
        ' One WeideNutzung per field, keyed by the field object, so repeated bookings on a field
        ' add to one list.
        Dim Nutzung As New Dictionary(Of Datenmodel.GrundDaten.Schlaege.Schlag, WeideNutzung)
        xWS.Range("B2") = DModell.AktuellerBetrieb.Name
        xWS.Range("B3") = DModell.AktuellerBetrieb.Kontakt.Strasse
        xWS.Range("B4") = DModell.AktuellerBetrieb.Kontakt.PLZ & " " & DModell.AktuellerBetrieb.Kontakt.Ort
        For Each sBW As Datenmodel.Buchen.Sammelbuchung In BWeid
            Dim WNutz As WeideNutzung = Nothing
            For Each ZO In sBW.Zuordnungen
                If Nutzung.ContainsKey(ZO.Schlag) = False Then
                    WNutz = New WeideNutzung
                    WNutz.Schlag = ZO.Schlag
                    Nutzung.Add(ZO.Schlag, WNutz)
                Else
                    WNutz = Nutzung(ZO.Schlag)
                End If
                ' All details of the booking go to every assigned field, so a booking on two
                ' fields lists its periods under both.
                For Each WD As Datenmodel.Buchen.WeideDetail In sBW.Details
                    WNutz.Weidegänge.Add(WD)
                Next
            Next
        Next

        Dim Zeile As Integer = 10
        Dim AnzTage As Integer = 365
        If Date.IsLeapYear(DModell.AktuellesJahr) Then AnzTage = 366
        For Each WNutz As WeideNutzung In Nutzung.Values
            xWS.Range("A" & Zeile) = WNutz.Schlag.SchlagNr
            xWS.Range("B" & Zeile) = WNutz.Schlag.Name
            xWS.Range("D" & Zeile) = WNutz.Schlag.Flaeche
            xWS.Range("E" & Zeile) = "ha"
            xWS.Range("F" & Zeile) = WNutz.Schlag.Hauptkultur.Name
            xWS.Range("A" & Zeile & ":I" & Zeile).Font.Bold = True
            Dim Farbe = xWS.Range("A6").Interior.Color
            xWS.Range("A" & Zeile & ":P" & Zeile).Interior.Color = Farbe
            Zeile += 1
            Dim ZeileStart As Integer = Zeile
            For Each WD In WNutz.Weidegänge
                If WD.Anzeigen Then
                    ' The end date counts the first day, so a start on 1 May with Tage = 3 shows 3
                    ' May.
                    xWS.Range("B" & Zeile) = WD.Sammelbuchung.FirstDate & "  bis  " & DateAdd(DateInterval.Day, WD.Tage - 1, WD.Sammelbuchung.FirstDate)
                    Zeile += 1
                    xWS.Range("B" & Zeile) = WD.Tierart.Name
                    xWS.Range("C" & Zeile) = WD.Tierzahl
                    xWS.Range("D" & Zeile) = WD.Tage
                    xWS.Range("E" & Zeile) = WD.Stunden
                    ' Share of the year grazed, e.g. 12 hours on 30 days in 365 gives 12 * 30 / 24
                    ' / 365 ≈ 0.041.
                    Dim WeideTage As Double = WD.Stunden * WD.Tage / 24 / AnzTage
                    xWS.Range("F" & Zeile) = WeideTage
                    ' Nitrogen is scaled by the grazing efficiency, while P and K are used as
                    ' stored.
                    Dim PStoff As Double = WD.Tierart.DungInfo.N * WD.Tierart.DungInfo.WeideWirksamkeit()
                    xWS.Range("G" & Zeile) = WD.Tierart.DungInfo.N
                    xWS.Range("H" & Zeile) = WD.Tierart.DungInfo.P
                    xWS.Range("I" & Zeile) = WD.Tierart.DungInfo.K
                    xWS.Range("J" & Zeile) = WD.Tierart.DungInfo.WeideWirksamkeit()
                    ' Columns K to M hold totals for the field, and N to P the same totals divided
                    ' by its area.
                    xWS.Range("K" & Zeile) = PStoff * WeideTage * WD.Tierzahl
                    xWS.Range("L" & Zeile) = WD.Tierart.DungInfo.P * WeideTage * WD.Tierzahl
                    xWS.Range("M" & Zeile) = WD.Tierart.DungInfo.K * WeideTage * WD.Tierzahl
                    xWS.Range("N" & Zeile) = PStoff * WeideTage / WNutz.Schlag.Flaeche * WD.Tierzahl
                    xWS.Range("O" & Zeile) = WD.Tierart.DungInfo.P * WeideTage / WNutz.Schlag.Flaeche * WD.Tierzahl
                    xWS.Range("P" & Zeile) = WD.Tierart.DungInfo.K * WeideTage / WNutz.Schlag.Flaeche * WD.Tierzahl
                    Zeile += 1
                End If
            Next
            ' The sum row goes in row Zeile, right under the last period. With no shown periods
            ' Bis is Start - 1 and Start is lowered to Bis; the range then covers only the empty K to P
            ' cells of the header row, so the sums are 0.
            Call AbschlussEintragen(xWS, Math.Min(ZeileStart, Zeile - 1), Zeile - 1)
            ' Leaves a blank row before the next field's header.
            Zeile += 1
        Next

    End Sub

    Private Sub AbschlussEintragen(xWS As Object, Start As Integer, Bis As Integer)
        ' The sum row sits right under Bis. E.g. two periods in rows 11 to 14 give Start 11, Bis
        ' 14 and =SUM(K11:K14) in row 15, where the date rows add nothing since their K to P cells
        ' are empty.
        xWS.Range("J" & Bis + 1) = "Summe"
        xWS.Range("J" & Bis + 1).Font.Bold = True
        xWS.Range("K" & Bis + 1) = "=SUM(K" & Start & ":K" & Bis & ")"
        xWS.Range("L" & Bis + 1) = "=SUM(L" & Start & ":L" & Bis & ")"
        xWS.Range("M" & Bis + 1) = "=SUM(M" & Start & ":M" & Bis & ")"
        xWS.Range("N" & Bis + 1) = "=SUM(N" & Start & ":N" & Bis & ")"
        xWS.Range("O" & Bis + 1) = "=SUM(O" & Start & ":O" & Bis & ")"
        xWS.Range("P" & Bis + 1) = "=SUM(P" & Start & ":P" & Bis & ")"
        Dim Farbe = xWS.Range("A6").Interior.Color
        xWS.Range("J" & Bis + 1 & ":J" & Bis + 1).Interior.Color = Farbe
        Farbe = xWS.Range("K7").Interior.Color
        xWS.Range("K" & Bis + 1 & ":M" & Bis + 1).Interior.Color = Farbe
        Farbe = xWS.Range("N7").Interior.Color
        xWS.Range("N" & Bis + 1 & ":P" & Bis + 1).Interior.Color = Farbe
    End Sub
    ''' <summary>
    ''' Holds one field and the grazing details assigned to it.
    ''' </summary>
    Private Class WeideNutzung
        Public Schlag As Datenmodel.GrundDaten.Schlaege.Schlag
        Public Weidegänge As New List(Of Datenmodel.Buchen.WeideDetail)

    End Class

End Class
End Namespace
