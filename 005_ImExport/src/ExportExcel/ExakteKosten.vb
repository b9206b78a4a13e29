' Fills one worksheet with an exact cost listing for a field (Schlag) or, when a Satz is given,
' for that Satz of the field. The header goes in row 4. From row 8 down, each shown booking
' assignment that belongs to the field or Satz gets a block of rows: labour or machine use,
' materials, other items, helper wage and a subtotal in column I. Bookings are gathered from the
' field's assignments, deduplicated by Id and sorted by first date before the blocks are written.
' Column H holds each amount for the assignment's area, and column G holds it divided by faktor
' (the Satz or field area). Harvest details are only collected during the cost pass and are
' written below the cost total, so they never enter it.
Imports System.Windows.Data
Imports Datenmodel

Namespace ExportExcel
    ''' <summary>
    ''' All work happens in the constructor: building an instance fills the sheet, and the class
    ''' adds no other member.
    ''' </summary>
    Class ExakteKosten
        Inherits ViewModelMaster
        ' Areas left off the field sheet; no area of Datenmodel has these values.
        Private Const FL_Allgemein As Datenmodel.Buchen.BuchungsBereich = 60, FL_Gebäude As Datenmodel.Buchen.BuchungsBereich = 61, FL_Pferdestall As Datenmodel.Buchen.BuchungsBereich = 62, Mahd_von_Flächen_ausserhalb_des_Betriebes As Datenmodel.Buchen.BuchungsBereich = 63
        ''' <summary>
        ''' xWS is used late bound through range(...).Value, so it must expose an Excel-style Range
        ''' and needs Option Strict Off. Schlag must not be Nothing; Satz may be Nothing, which
        ''' means the whole field.
        ''' </summary>
        Sub New(xWS As Object, Schlag As Datenmodel.GrundDaten.Schlaege.Schlag, Satz As Datenmodel.GrundDaten.Saetze.Satz)
            'HeaderDaten einfügen
            Dim dieJahr = Schlag.Erntejahr

            xWS.range("B4").Value = Schlag.SchlagNr
            xWS.range("C4").Value = Schlag.Name
            xWS.range("H4").Value = Schlag.Flaeche

            ' faktor is the divisor for every per-area value in column G and becomes the Satz area
            ' when a Satz is given. einsatzfaktor stays the field area and is only used to rescale
            ' field-wide hours in columns J and K.
            Dim faktor As Double = Schlag.Flaeche
            Dim einsatzfaktor As Double = Schlag.Flaeche

            If Satz IsNot Nothing Then
                xWS.range("G4").Value = Satz.Name
                faktor = Satz.Flaeche
                ' H4 is overwritten so the area in the header matches the divisor used below.
                xWS.range("H4").Value = Satz.Flaeche
            End If


            Dim SammelBuchungen As New List(Of Datenmodel.Buchen.Sammelbuchung)
            ' Keyed by booking Id, so a booking reached through several assignments of the field
            ' is listed only once.
            Dim dictSammelbuchungen As New Dictionary(Of Guid, Datenmodel.Buchen.Sammelbuchung)

            If Satz Is Nothing Then
                For Each tmBu In Schlag.BuchungsZuordnungen.Values
                    If tmBu.Anzeigen AndAlso tmBu.Sammelbuchung.Status = Datenmodel.Buchen.BuchungsStatus.gebucht AndAlso tmBu.Sammelbuchung.Anzeigen Then
                        dictSammelbuchungen(tmBu.Sammelbuchung.Id) = tmBu.Sammelbuchung
                    End If
                Next
            Else
                'Alle Buchungen zu Schlag Und Satz filtern
                For Each tmBu In Schlag.BuchungsZuordnungen.Values
                    ' With a Satz, field-wide assignments (no Satz) count as well as those made to
                    ' this exact Satz object.
                    If tmBu.Anzeigen AndAlso tmBu.Sammelbuchung.Status = Datenmodel.Buchen.BuchungsStatus.gebucht AndAlso tmBu.Sammelbuchung.Anzeigen AndAlso
                    (tmBu.Satz Is Nothing OrElse tmBu.Satz Is Satz) Then
                        dictSammelbuchungen(tmBu.Sammelbuchung.Id) = tmBu.Sammelbuchung
                    End If
                Next
            End If

            'Ernteerträge im Satz aufführen
            Dim ErnteZuordungen As New List(Of Datenmodel.Buchen.BuchungsZuordnung)
            ' Filled in step with ErnteZuordungen, so index i of both lists describes the same
            ' harvest entry.
            Dim ErnteDetails As New List(Of Datenmodel.Buchen.ErDetail)

            ' Each block increments before it writes, so the first block lands in row 8. Row 7 is
            ' also where the grand-total ranges begin.
            Dim eintragszeile As Integer = 7
            Dim lcv As New ListCollectionView(dictSammelbuchungen.Values.ToList)
            ' The sort key is a property name given as a string, so renaming FirstDate on
            ' Sammelbuchung is not caught at compile time.
            lcv.SortDescriptions.Add(New ComponentModel.SortDescription("FirstDate", ComponentModel.ListSortDirection.Ascending))

            For Each SammelBuchung As Datenmodel.Buchen.Sammelbuchung In lcv
                For Each zu As Datenmodel.Buchen.BuchungsZuordnung In SammelBuchung.Zuordnungen
                    If SammelBuchung.Anzeigen = False Then
                        Continue For
                    End If
                    ' These checks run per assignment, so bookings in the excluded areas add
                    ' neither cost rows nor harvest entries.
                    If SammelBuchung.Bereich = FL_Pferdestall Then Continue For
                    If SammelBuchung.Bereich = FL_Gebäude Then Continue For
                    If SammelBuchung.Bereich = Mahd_von_Flächen_ausserhalb_des_Betriebes Then Continue For
                    If SammelBuchung.Bereich = FL_Allgemein Then Continue For

                    If zu.Anzeigen Then
                        ' A booking can have several matching assignments, and each one produces
                        ' its own block.
                        Dim istZuordnung As Boolean = False
                        If Satz Is Nothing Then
                            istZuordnung = zu.Schlag Is Schlag

                        Else
                            ' Example: with a Satz given, an assignment to another Satz of the
                            ' same field is skipped, while an assignment to the field without a
                            ' Satz is kept.
                            istZuordnung = zu.Satz Is Satz OrElse (zu.Satz Is Nothing AndAlso zu.Schlag Is Schlag)

                        End If
                        If istZuordnung Then
                            'Wichtig!!! in einem Kategorischen Satz enthaltende Schläge zuordnen


                            eintragszeile += 1
                            Dim eintragzeilenStart = eintragszeile
                            xWS.range("B" & eintragszeile).Value = zu.Datum.Date
                            If SammelBuchung.Taetigkeit IsNot Nothing Then
                                xWS.range("C" & eintragszeile).Value = SammelBuchung.Taetigkeit.Name
                            End If
                            ' The hectare note goes in column B one row below the date, which is
                            ' the row the block's next line uses.
                            If zu.Einsatzflaeche <> faktor Then
                                xWS.range("B" & eintragszeile + 1).Value = $"({zu.Einsatzflaeche} ha)"
                            End If

                            Dim ma As Datenmodel.GrundDaten.Mitarbeitende.Mitarbeiter = SammelBuchung.Mitarbeiter
                            If SammelBuchung.MaschinenKombi IsNot Nothing Then
                                If SammelBuchung.MaschinenKombi.Dienstleister = False Then
                                    If ma IsNot Nothing Then
                                        ' The employee name replaces the activity name written to
                                        ' column C just above.
                                        xWS.range("C" & eintragszeile).Value = ma.Name
                                        If ma.Lohn IsNot Nothing Then
                                            'Arbeitskosten
                                            xWS.range("G" & eintragszeile).Value = ((ma.Lohn * zu.RealDauer * zu.Einsatzflaeche) / faktor)
                                            xWS.range("H" & eintragszeile).Value = ((ma.Lohn * zu.RealDauer) * zu.Einsatzflaeche)

                                        End If
                                    End If
                                    ' Field-wide hours are taken per field hectare and then scaled
                                    ' to the Satz area. Example: RealDauer 2, Einsatzflaeche 5,
                                    ' field 10 ha, Satz 4 ha gives J = 1 and K = 4.
                                    If Satz IsNot Nothing AndAlso zu.Satz Is Nothing Then
                                        xWS.range("J" & eintragszeile).Value = ((zu.RealDauer * zu.Einsatzflaeche) / einsatzfaktor)
                                        xWS.range("K" & eintragszeile).Value = ((zu.RealDauer * zu.Einsatzflaeche) / einsatzfaktor * faktor)

                                    Else
                                        xWS.range("J" & eintragszeile).Value = ((zu.RealDauer * zu.Einsatzflaeche) / faktor)
                                        xWS.range("K" & eintragszeile).Value = ((zu.RealDauer * zu.Einsatzflaeche))

                                    End If
                                End If
                                ' Only one of the contractor, no-machinery, manual-work and
                                ' machine-list branches runs, each on new rows. When
                                ' MaschinenKombi is Nothing, the block gets neither labour nor
                                ' machine rows.
                                If SammelBuchung.MaschinenKombi.Dienstleister Then
                                    'Eintrag 1 - Dienstleister
                                    eintragszeile += 1
                                    xWS.range("C" & eintragszeile).Value = "Dienstleister"
                                    xWS.range("G" & eintragszeile).Value = SammelBuchung.KostenLU * zu.Einsatzflaeche / faktor
                                    xWS.range("H" & eintragszeile).Value = SammelBuchung.KostenLU * zu.Einsatzflaeche

                                ElseIf SammelBuchung.MaschinenKombi.Entfaellt Then
                                    eintragszeile += 1
                                    xWS.range("C" & eintragszeile).Value = "kein Technikeinsatz"
                                ElseIf SammelBuchung.MaschinenKombi.Handarbeit Then
                                    ' The row is used even when there is no activity name, so it
                                    ' may stay empty.
                                    eintragszeile += 1
                                    'Eintrag 1 - Metadaten
                                    If SammelBuchung.Taetigkeit?.Name IsNot Nothing Then
                                        xWS.range("C" & eintragszeile).Value = "Handarbeitsgang: " & SammelBuchung.Taetigkeit.Name

                                    End If
                                Else
                                    'Maschinen
                                    For Each maschEinsatz As Datenmodel.GrundDaten.MaschinenEinsaetze.MaschinenEinsatz In SammelBuchung.MaschinenKombi.MaschinenEinsatzListe
                                        If Not maschEinsatz.geloescht AndAlso maschEinsatz.Maschine IsNot Nothing Then

                                            eintragszeile += 1
                                            xWS.range("C" & eintragszeile).Value = maschEinsatz.Maschine.Name
                                            Dim einsatz As Double = 0
                                            ' Rate times hours for mode 0, the plain rate for mode
                                            ' 1, and the rate times a detail quantity for modes 2
                                            ' and 3. Any other mode Id leaves einsatz at 0, so a
                                            ' zero cost row is written.
                                            Select Case maschEinsatz.Maschine.Abrechnungsmodus.Id
                                                Case 0
                                                    'UTS
                                                    einsatz = maschEinsatz.Maschine.GetEinsatzkosten(dieJahr) * zu.RealDauer

                                                Case 1
                                                    'ha
                                                    einsatz = maschEinsatz.Maschine.GetEinsatzkosten(dieJahr)

                                                Case 2, 3
                                                    'Einheiten von Details
                                                    If SammelBuchung.Details.Count > 0 Then
                                                        ' Only the first detail's quantity is used, whatever
                                                        ' its type.
                                                        einsatz = maschEinsatz.Maschine.GetEinsatzkosten(dieJahr) * SammelBuchung.Details.Item(0).Menge

                                                    End If

                                            End Select

                                            xWS.range("G" & eintragszeile).Value = einsatz * zu.Einsatzflaeche / faktor
                                            xWS.range("H" & eintragszeile).Value = einsatz * zu.Einsatzflaeche
                                        End If
                                    Next
                                End If
                            End If

                            'Materialzeilen
                            For Each bd As Datenmodel.Buchen.BuchungsDetailElementMaster In SammelBuchung.Details
                                ' Bookable material details; the price per unit is GrundPreis
                                ' times GrundMenge, scaled by area like the other rows.
                                If bd.Anzeigen AndAlso (TypeOf bd Is Datenmodel.Buchen.BeDetail Or TypeOf bd Is Datenmodel.Buchen.PsDetail Or TypeOf bd Is Datenmodel.Buchen.MdDetail Or TypeOf bd Is Datenmodel.Buchen.WdDetail Or TypeOf bd Is Datenmodel.Buchen.WaDetail) Then
                                    eintragszeile += 1
                                    xWS.range("C" & eintragszeile).Value = bd.Mittel?.Name
                                    xWS.range("E" & eintragszeile).Value = bd.Menge
                                    xWS.range("F" & eintragszeile).Value = bd.Mittel?.DosierEH.Name & "/ha"
                                    xWS.range("G" & eintragszeile).Value = ((bd.GrundPreis * bd.GrundMenge) * zu.Einsatzflaeche / faktor)
                                    xWS.range("H" & eintragszeile).Value = ((bd.GrundPreis * bd.GrundMenge) * zu.Einsatzflaeche)

                                ElseIf bd.Anzeigen AndAlso TypeOf bd Is Datenmodel.Buchen.ErDetail Then
                                    'Nebenprodukte bereithalten
                                    ErnteZuordungen.Add(zu)
                                    ' The cast follows the type test in the same condition, so it
                                    ' cannot fail. Harvest rows are only written after the cost
                                    ' total.
                                    ErnteDetails.Add(DirectCast(bd, Datenmodel.Buchen.ErDetail))

                                ElseIf bd.Anzeigen AndAlso TypeOf bd Is Datenmodel.Buchen.SonstigeDetail Then
                                    'Zeile 2 - Bezahlter Eintrag
                                    Dim det As Datenmodel.Buchen.SonstigeDetail = bd
                                    ' A new row is added for this type.
                                    eintragszeile += 1
                                    xWS.range("C" & eintragszeile).Value = det.Zweck
                                    ' Income entries are written positive and other entries
                                    ' negative.
                                    Dim faktor1 As Double = If(det.Einnahme, 1, -1)
                                    xWS.range("G" & eintragszeile).Value = (det.GrundPreis * faktor1) * zu.Einsatzflaeche / faktor
                                    xWS.range("H" & eintragszeile).Value = (det.GrundPreis * faktor1) * zu.Einsatzflaeche

                                End If
                            Next

                            'Helferlohn
                            If SammelBuchung.HelferLohn IsNot Nothing AndAlso SammelBuchung.HelferStunden IsNot Nothing Then
                                ' The product of the two nullable values; a zero or negative
                                ' result writes no helper row.
                                Dim HelferLohnSumme = SammelBuchung.HelferStunden * SammelBuchung.HelferLohn
                                If HelferLohnSumme > 0 Then
                                    'Flächensätze und Faktoren berücksichtigen
                                    Dim baseEinsatzfaktor As Double = 0
                                    Dim einsatzRel As Double = 0

                                    'Arbeiterlogenverteilung anpassen
                                    For Each bzord In SammelBuchung.Zuordnungen
                                        ' The deleted flag is the booking's own, so either every
                                        ' assignment's area is summed, hidden ones included, or
                                        ' none is and the total stays 0.
                                        If Not SammelBuchung.geloescht Then
                                            baseEinsatzfaktor += bzord.Einsatzflaeche
                                            If bzord.Schlag Is Schlag Then
                                                einsatzRel = bzord.Einsatzflaeche
                                            End If
                                        End If
                                    Next
                                    eintragszeile += 1
                                    If Satz IsNot Nothing AndAlso zu.Satz Is Nothing Then
                                        'Wenn Sammelbuchung eine Satzoption enthält diese verwenden, um den prozentual gerechten AnteilLotigkeitsfaktor zu erkennen
                                        Dim SatzFaktor = zu.Schlag.SatzListe.Where(Function(S) S.Anzeigen).Sum(Function(S) S.Flaeche)

                                        ' Scales to the Satz share of all shown Satz areas.
                                        ' Example: 100 * 4 / 10 = 40. A SatzFaktor of zero
                                        ' gives Infinity.
                                        HelferLohnSumme *= Satz.Flaeche / SatzFaktor
                                    End If
                                    ' Without a Satz, an assignment made to a Satz gets the Satz's
                                    ' share of all assigned area. Example: 100 * 4 / 10 = 40 when
                                    ' the booking's assignments cover 10 ha.
                                    If Satz Is Nothing AndAlso zu.Satz IsNot Nothing Then

                                        HelferLohnSumme *= zu.Satz.Flaeche / baseEinsatzfaktor
                                    End If


                                    xWS.range("C" & eintragszeile).Value = "Helferlohn"
                                    ' Per-area value uses faktor, like the other G cells, even
                                    ' though the sum may already be scaled above.
                                    xWS.range("G" & eintragszeile).Value = HelferLohnSumme / faktor
                                    xWS.range("H" & eintragszeile).Value = HelferLohnSumme
                                End If
                            End If

                            'Summenformel eintragen
                            xWS.range("I" & eintragszeile) = "=SUM(H" & eintragzeilenStart & ":H" & eintragszeile & ")"

                        End If
                    End If
                Next
            Next

            ' Leaves one empty row between the last block and the total.
            eintragszeile = eintragszeile + 2
            xWS.range("C" & eintragszeile).Value = "Summe Aufwand"
            xWS.range("G" & eintragszeile) = "=SUM(G7:G" & eintragszeile - 1 & ")"
            xWS.range("H" & eintragszeile) = "=SUM(H7:H" & eintragszeile - 1 & ")"

            'Ernteerträge
            eintragszeile += 1
            ' Harvest rows come after the cost total, so their values are not included in Summe
            ' Aufwand, and no total is written for them.
            If ErnteZuordungen.Count > 0 Then
                'Überschrift
                xWS.range("B" & eintragszeile).Value = "Ertrag"
                eintragszeile += 1
                For i = 0 To ErnteZuordungen.Count - 1
                    Dim zu = ErnteZuordungen(i)
                    eintragszeile += 1
                    xWS.range("B" & eintragszeile).Value = zu.Datum.Date
                    If zu.Sammelbuchung.Details.Count > 0 Then

                        ' Reads the ErDetail collected together with this assignment.
                        Dim SummeZeile As Datenmodel.Buchen.ErDetail = ErnteDetails(i)
                        ' Here the hectare note shares the row with the quantity, in column C,
                        ' unlike the cost blocks.
                        If SummeZeile IsNot Nothing Then
                            If zu.Einsatzflaeche <> faktor Then
                                xWS.range("C" & eintragszeile).Value = $"({zu.Einsatzflaeche} ha)"
                            End If

                            xWS.range("E" & eintragszeile).Value = SummeZeile.Menge
                            ' Mittel is used without a null check here, unlike in the material
                            ' rows.
                            xWS.range("F" & eintragszeile).Value = SummeZeile.Mittel.DosierEH.Name & "/ha"
                            If SummeZeile.Nebenprodukt Then
                                xWS.range("D" & eintragszeile).Value = "NebenProd."
                            End If
                            ' Without a price, only the quantity and unit are shown. Example:
                            ' Menge 8, Preis 20, area 5, faktor 10 gives G = 80 and H = 800.
                            If SummeZeile.Preis IsNot Nothing Then
                                'Summen Grundlagen
                                xWS.range("G" & eintragszeile).Value = (SummeZeile.Menge * SummeZeile.Preis) * zu.Einsatzflaeche / faktor
                                xWS.range("H" & eintragszeile).Value = (SummeZeile.Menge * SummeZeile.Preis) * zu.Einsatzflaeche

                            End If

                        End If
                    End If
                Next

            End If

        End Sub
    End Class


End Namespace
