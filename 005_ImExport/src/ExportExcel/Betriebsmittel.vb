' Fills a late-bound Excel worksheet with the stock ledger of one operating material, all within
' the constructor, so creating an instance writes the sheet. The material name goes in A1, the
' opening stock in row 5, and one row per movement from row 7 down. After the movements come an
' optional application total and, after one blank row, the closing stock. Every quantity goes in
' column F with the material's dosing unit name in G.
Namespace ExportExcel
Friend Class Betriebsmittel
    Inherits ViewModelMaster

    Public Sub New(xWS As Object, BMContainer As BetriebsmittelContainer)
        xWS.range("A1").Value = BMContainer.BMittel.Name
        Dim xrow As Integer = 5

        xWS.range("B" & xrow).Value = "Anfangsbestand"

        ' The label is written in any case, but without an opening stock the quantity and unit
        ' cells stay empty.
        If BMContainer.Anfangsbestand.HasValue Then
            xWS.range("F" & xrow).Value = BMContainer.Anfangsbestand
            xWS.range("G" & xrow).Value = CType(BMContainer.BMittel.DosierEH, Datenmodel.Stammdaten.StammdatenMaster.StammdatenElement).Name
        End If
        ' Row 6 is left blank as a spacer.
        xrow = 7
        For Each item In BMContainer.BewegungsListe
            xWS.range("C" & xrow).Value = item.Datum.ToString("dd.MM.yy")
            ' A movement type outside these three still gets date, quantity and unit, with B and D
            ' left empty.
            Select Case item.BewegungsTyp
                Case BetriebsmittelContainer.BewegnungsTypen.Zugang

                    xWS.range("B" & xrow).Value = "Zu"
                    If item.Partner IsNot Nothing Then
                        xWS.range("D" & xrow).Value = item.Partner.Name
                    End If
                Case BetriebsmittelContainer.BewegnungsTypen.Abgabe
                    xWS.range("B" & xrow).Value = "Ab"
                    If item.Partner IsNot Nothing Then
                        xWS.range("D" & xrow).Value = item.Partner.Name
                    End If
                Case BetriebsmittelContainer.BewegnungsTypen.Ausbringung
                    xWS.range("B" & xrow).Value = "Aus"
                    ' With a set, D reads "field / set"; otherwise only the field name.
                    If item.Satz Is Nothing Then
                        xWS.range("D" & xrow).Value = CType(item.Schlag, Datenmodel.GrundDaten.SchlagSatzMaster).Name
                    Else
                        xWS.range("D" & xrow).Value = CType(item.Schlag, Datenmodel.GrundDaten.SchlagSatzMaster).Name & " / " & CType(item.Satz, Datenmodel.GrundDaten.SchlagSatzMaster).Name
                    End If
            End Select
            xWS.range("F" & xrow).Value = item.Menge
            xWS.range("G" & xrow).Value = CType(BMContainer.BMittel.DosierEH, Datenmodel.Stammdaten.StammdatenMaster.StammdatenElement).Name
            xrow += 1
        Next
        ' Example: three movements fill rows 7–9, so the total lands on row 10 and the closing
        ' stock on row 12; without a total it lands on row 11.
        If BMContainer.Ausbringung.HasValue Then
            xWS.range("D" & xrow).Value = "Ausbringung"
            xWS.range("F" & xrow).Value = BMContainer.Ausbringung
            xWS.range("G" & xrow).Value = CType(BMContainer.BMittel.DosierEH, Datenmodel.Stammdaten.StammdatenMaster.StammdatenElement).Name
            xrow += 1
        End If
        xrow += 1
        xWS.range("B" & xrow).Value = "Endbestand"
        xWS.range("F" & xrow).Value = BMContainer.Endbestand
        xWS.range("G" & xrow).Value = CType(BMContainer.BMittel.DosierEH, Datenmodel.Stammdaten.StammdatenMaster.StammdatenElement).Name

        'Spalte B: Zu, Ab oder Aus
        'Spalte C: Datum
        'Spalte D: Lieferant / Kunde / Schlag / Satz
        'Spalte F: Menge
        'Spalte G: Dosiereinheit

    End Sub

End Class
End Namespace
