' Writes a yearly irrigation report onto a worksheet object passed in untyped. The constructor
' takes the collective bookings in the watering area that are shown and start in the current year,
' sorted by first date, and groups them by each water resource named in their details. For each
' source it writes a name row, then for each booking a date row, one row per shown field with
' area, rate and net quantity, and the booking's total. A source total row closes each group. The
' row counter only grows, so each line lands below the previous one.
Imports Datenmodel

Namespace ExportExcel
    Public Class Bewaesserung
        Inherits ViewModelMaster

        ''' <summary>
        ''' Calls on xWS are resolved at run time, so any object with a matching range(...).Value
        ''' member is accepted.
        ''' </summary>
        Public Sub New(ByVal xWS As Object)
            xWS.range("A1").Value = "Bewässerung"
            xWS.range("A3").Value = "Kalenderjahr " & DModell.AktuellesJahr

            Dim lList As IEnumerable(Of Buchen.Sammelbuchung) = From B As Buchen.Sammelbuchung In DModell.Buchungen.Sammelbuchungen.SammelbuchungsListe.Values Where B.Bereich = Buchen.BuchungsBereich.Wassergabe AndAlso B.Anzeigen AndAlso B.FirstDate.Year = DModell.AktuellesJahr Order By B.FirstDate
            Dim xList As New Dictionary(Of Datenmodel.Betriebsmittel.Wasser, List(Of Buchen.Sammelbuchung))
            For Each SB In lList
                For Each BE In SB.Details
                    If TypeOf BE.Mittel Is Datenmodel.Betriebsmittel.Wasser Then
                        ' A booking is added once per matching water detail, so two details of the
                        ' same source list it twice under that source.
                        If Not xList.ContainsKey(BE.Mittel) Then xList(BE.Mittel) = New List(Of Buchen.Sammelbuchung)
                        xList(BE.Mittel).Add(SB)
                    End If
                Next
            Next
            ' Each row write increments first, so the first source name lands on row 6.
            Dim i As Integer = 5
            Dim x As Integer
            For Each xKvP As KeyValuePair(Of Datenmodel.Betriebsmittel.Wasser, List(Of Buchen.Sammelbuchung)) In xList
                Dim lMenge As Double = 0
                x = 0
                i += 1
                xWS.range("A" & i).Value = xKvP.Key.Name

                For Each SB In xKvP.Value
                    Dim lGesMenge As Double = 0
                    i += 1
                    Dim WaBE As Buchen.WaDetail = Nothing
                    xWS.range("B" & i).Value = SB.FirstDate.ToShortDateString

                    For Each BE In SB.Details
                        If TypeOf BE Is Buchen.WaDetail AndAlso BE.Mittel Is xKvP.Key Then
                            ' Only the first water detail for this source is used, and its quantity is the
                            ' per-hectare rate for every field.
                            WaBE = BE
                            Exit For
                        End If
                    Next
                    ' The date row is already written, so a booking without a matching WaDetail
                    ' leaves a date line with no fields or total.
                    If WaBE Is Nothing Then Continue For

                    For Each BZ As Buchen.BuchungsZuordnung In SB.Zuordnungen
                        If BZ.Anzeigen Then
                            x += 1
                            i += 1
                            xWS.range("C" & i).Value = BZ.Schlag.Name
                            xWS.range("F" & i).Value = BZ.Einsatzflaeche
                            xWS.range("G" & i).Value = "ha"
                            xWS.range("H" & i).Value = WaBE.Menge
                            xWS.range("I" & i).Value = WaBE.Mittel.DosierEH.Name & "/ha"
                            ' Net quantity is area times per-hectare rate, e.g. 2.5 ha at 30 gives
                            ' 75 in column J.
                            Dim lMngNet As Double = BZ.Einsatzflaeche * WaBE.Menge
                            xWS.range("J" & i).Value = lMngNet
                            xWS.range("K" & i).Value = WaBE.Mittel.DosierEH.Name
                            lGesMenge += lMngNet
                            lMenge += lMngNet
                        End If
                    Next
                    ' The booking total goes on its last field row, or on the date row if no field
                    ' was shown.
                    xWS.range("L" & i).Value = lGesMenge
                    xWS.range("M" & i).Value = xKvP.Key.DosierEH.Name
                    ' x counts this source's field rows and is reset for each source. Once it
                    ' passes 1000, the rest of this source's bookings are skipped.
                    If x > 1000 Then Exit For

                Next
                i += 1
                xWS.range("A" & i).Value = "Gesamt Menge für " & xKvP.Key.Name
                xWS.range("L" & i).Value = lMenge
                xWS.range("M" & i).Value = xKvP.Key.DosierEH.Name
            Next

        End Sub
    End Class
End Namespace
