' Builds an economics report on the "Ökonomik" sheet of a late-bound Excel workbook, with costs
' and revenues taken from booked field operations. Ausgabe walks the given fields and finds or
' creates one Einheit accumulator per field or per main crop, depending on EinzelSchlag. For each
' displayed, booked collective booking it adds machine, labour, material, harvest and other-cost
' amounts into that accumulator. It then writes one four-row block per accumulator from row 9 on,
' and hides the fourth row of every block on both the "Ökonomik" and "Ergebnis" sheets.
Imports Datenmodel.Buchen
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Betriebsmittel.Sorten
Imports Datenmodel
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Kulturen
Imports Datenmodel.GrundDaten.Schlaege

Namespace ExportExcel
    Friend Class Oekonomik
        Inherits ExcelExportMaster

        ''' <summary>
        ''' xWB is used only through late binding, so the sheets "Ökonomik" and "Ergebnis" and every
        ''' range address must exist when the code runs. EinzelSchlag = True gives one block per
        ''' field; False groups fields by their Hauptkultur.
        ''' </summary>
        Sub Ausgabe(xWB As Object, EinzelSchlag As Boolean, SL As List(Of Schlag))
            Dim WS As Object
            Dim ES As Object
            Dim StartRow As Integer
            Dim Nr As Integer
            Dim DN As ErDetail
            Dim SonstDetail As SonstigeDetail

            WS = xWB.Sheets("Ökonomik")
            ES = xWB.Sheets("Ergebnis")

            ' Writes the season as the previous and the current model year, so AktuellesJahr = N
            ' is shown as "N-1 / N".
            WS.range("F1").Value = CStr(DModell.AktuellesJahr - 1) & " / " & CStr(DModell.AktuellesJahr)
            WS.range("A3").Value = DModell.AktuellerBetrieb.Name
            WS.range("B3").Value = DModell.AktuellerBetrieb.Kontakt.PLZ & " " & DModell.AktuellerBetrieb.Kontakt.Ort
            ' Only one of these two dictionaries gets filled: SchlagListe in per-field mode,
            ' Summen in per-crop mode.
            Dim Summen As New Dictionary(Of Kultur, Einheit)
            Dim SchlagListe As New Dictionary(Of Schlag, Einheit)

            Nr = 0
            For Each SL1 In SL
                Nr += 1
                OnProgress(Nr, SL.Count, "Ökonomik: " & SL1.Name)

                ' The field's harvest year, not the model year, selects the machine cost rate
                ' through GetEinsatzkosten.
                Dim Jahr As Integer = SL1.Erntejahr
                Dim E As Einheit
                If EinzelSchlag Then
                    If Not SchlagListe.ContainsKey(SL1) Then
                        ' In per-field mode Ertrag is copied from the field as is, and the
                        ' accumulator's own SchlagListe stays empty.
                        E = New Einheit With {.Schlag = SL1, .Kultur = SL1.Hauptkultur, .Ertrag = SL1.Ertrag}
                        SchlagListe.Add(SL1, E)
                    Else
                        E = SchlagListe.Item(SL1)
                    End If
                Else
                    If Not Summen.ContainsKey(SL1.Hauptkultur) Then
                        E = New Einheit With {.Kultur = SL1.Hauptkultur}
                        Summen.Add(E.Kultur, E)
                    Else
                        E = Summen.Item(SL1.Hauptkultur)
                    End If
                    ' Ertrag here is the sum of area times yield, so it can later be divided by
                    ' Flaeche to give an area-weighted average. For 2 ha at 80 and 3 ha at 70 this
                    ' gives 160 + 210 = 370, and 370 / 5 = 74.0 dt/ha.
                    If E.SchlagListe.Contains(SL1) = False Then
                        E.SchlagListe.Add(SL1)
                        E.Ertrag += SL1.Flaeche * SL1.Ertrag
                    End If
                End If

                For Each BS In SL1.BuchungsZuordnungen.Values
                    ' A booking counts only if both the assignment and its collective booking are
                    ' displayed and the status is gebucht.
                    If BS.Anzeigen AndAlso BS.Sammelbuchung.Anzeigen AndAlso BS.Sammelbuchung.Status = BuchungsStatus.gebucht Then
                        Dim SB As Sammelbuchung = BS.Sammelbuchung
                        Dim Kosten As Double = 0
                        If Not SB.MaschinenKombi Is Nothing Then
                            ' For a contractor, the cost is KostenLU per hectare times the worked
                            ' area. If KostenLU is Nothing, the machine cost stays 0.
                            If SB.MaschinenKombi.Dienstleister Then
                                If Not SB.KostenLU Is Nothing Then
                                    Kosten = CDbl(SB.KostenLU * BS.Einsatzflaeche)
                                End If
                            Else
                                For Each [ME] In SB.MaschinenKombi.MaschinenEinsatzListe

                                    ' Each machine adds to Kosten by its billing mode. Mode 0
                                    ' multiplies rate, RealDauer and area (rate 10, duration 1.5,
                                    ' 4 ha gives 60). Mode 1 multiplies rate and area. Modes 2 and
                                    ' 3 multiply rate, the first detail's Menge and area. Any
                                    ' other mode adds nothing.
                                    Select Case [ME].Maschine.Abrechnungsmodus.Id
                                        Case 0
                                            Kosten += [ME].Maschine.GetEinsatzkosten(Jahr) * BS.RealDauer * BS.Einsatzflaeche
                                        Case 1
                                            Kosten += [ME].Maschine.GetEinsatzkosten(Jahr) * BS.Einsatzflaeche
                                        Case 2, 3
                                            If SB.Details.Count > 0 Then
                                                Kosten += [ME].Maschine.GetEinsatzkosten(Jahr) * SB.Details(0).Menge * BS.Einsatzflaeche
                                            End If
                                    End Select
                                Next
                            End If
                        End If

                        If Not SB.Mitarbeiter Is Nothing AndAlso Not SB.Mitarbeiter.Lohn Is Nothing Then
                            ' Employee wages are skipped when the machine combination is a
                            ' contractor. Otherwise they are wage × RealDauer × area.
                            If Not SB.MaschinenKombi Is Nothing AndAlso SB.MaschinenKombi.Dienstleister Then
                            Else
                                E.Lohn += CDbl(SB.Mitarbeiter.Lohn * BS.RealDauer * BS.Einsatzflaeche)
                            End If

                        End If
                        ' Helper pay is hours × wage and is not scaled by the worked area. It is
                        ' added once per booking assignment.
                        If SB.HelferLohn IsNot Nothing AndAlso SB.HelferStunden IsNot Nothing Then

                            E.LohnHelfer += CDbl(SB.HelferStunden * SB.HelferLohn)

                        End If


                        ' The machine cost goes to exactly one technique column by booking area.
                        ' Areas under Case Else drop Kosten entirely.
                        Select Case SB.Bereich
                            Case BuchungsBereich.Mechanisch
                                E.MMtec += Kosten
                            Case BuchungsBereich.Bestellung
                                E.BEtec += Kosten
                            Case BuchungsBereich.PflanzenSchutz
                                E.PStec += Kosten
                            Case BuchungsBereich.Mineraldüngung
                                E.MDtec += Kosten
                            Case BuchungsBereich.Wirtschaftsdünger
                                E.WDtec += Kosten
                            Case BuchungsBereich.Wassergabe
                                E.WAtec += Kosten
                            Case BuchungsBereich.Ernte
                                ' HatErtrag switches the output's yield row from the yield target
                                ' to the realised yield.
                                E.HatErtrag = True
                                E.ERtec += Kosten
                                DN = TryCast(SB.Details(0), ErDetail)

                                ' Revenue is added only for a displayed detail with a price: Menge
                                ' × Preis × area.
                                If Not DN Is Nothing AndAlso DN.Anzeigen Then
                                    If Not DN.Preis Is Nothing Then
                                        E.ER += CDbl(DN.Menge * DN.Preis * BS.Einsatzflaeche)
                                    End If
                                End If

                                ' Realised yield is collected even for undisplayed details.
                                ' GrundMenge / 100 is weighted by area, so GrundMenge 8000 on 2 ha
                                ' adds 160 to RealErtrag and 2 to ErtragFlaeche.
                                If Not DN Is Nothing Then
                                    E.RealErtrag += (DN.GrundMenge / 100.0) * BS.Einsatzflaeche
                                    E.ErtragFlaeche += BS.Einsatzflaeche
                                End If


                            Case BuchungsBereich.SonstigeKosten
                                ' Other costs use the first detail only. Preis × area goes to
                                ' SoErtrag when the detail is flagged as income, and to SoKost
                                ' otherwise.
                                SonstDetail = TryCast(SB.Details(0), SonstigeDetail)
                                If Not SonstDetail Is Nothing Then
                                    If SonstDetail.Einnahme = True Then
                                        E.SoErtrag += CDbl(SonstDetail.Preis * BS.Einsatzflaeche)
                                    Else
                                        E.SoKost += CDbl(SonstDetail.Preis * BS.Einsatzflaeche)
                                    End If
                                End If
                            Case Else

                        End Select
                        ' Material cost for every displayed detail that has a product and a base
                        ' price is GrundMenge × GrundPreis × area × Faktor. The type of the
                        ' product picks the column, and product types not listed are ignored.
                        For Each BE In SB.Details
                            If BE.Anzeigen AndAlso Not BE.Mittel Is Nothing Then
                                If Not BE.GrundPreis Is Nothing Then
                                    If TypeOf BE.Mittel Is MineralDuenger Then
                                        E.MD += CDbl(BE.GrundMenge * BE.GrundPreis * BS.Einsatzflaeche * BS.Faktor)

                                    ElseIf TypeOf BE.Mittel Is PsMittel Then
                                        ' Plant-protection products booked in the sowing area
                                        ' count as seed dressing (Beize), not as spraying cost.
                                        If SB.Bereich = BuchungsBereich.Bestellung Then
                                            E.Beize += CDbl(BE.GrundMenge * BE.GrundPreis * BS.Einsatzflaeche * BS.Faktor)
                                        Else
                                            E.PS += CDbl(BE.GrundMenge * BE.GrundPreis * BS.Einsatzflaeche * BS.Faktor)
                                        End If
                                    ElseIf TypeOf BE.Mittel Is Zwischenfrucht Then
                                        E.ZF += CDbl(BE.GrundMenge * BE.GrundPreis * BS.Einsatzflaeche * BS.Faktor)
                                    ElseIf TypeOf BE.Mittel Is Wasser Then
                                        E.WA += CDbl(BE.GrundMenge * BE.GrundPreis * BS.Einsatzflaeche * BS.Faktor)
                                    ElseIf TypeOf BE.Mittel Is WirtschaftsDuenger Then
                                        E.WD += CDbl(BE.GrundMenge * BE.GrundPreis * BS.Einsatzflaeche * BS.Faktor)
                                    ElseIf TypeOf BE.Mittel Is Sorte Then
                                        E.BE += CDbl(BE.GrundMenge * BE.GrundPreis * BS.Einsatzflaeche * BS.Faktor)
                                    End If
                                End If
                            End If
                        Next

                    End If

                Next
            Next

            ' Dictionary values are written in the order they come back from the dictionary.
            Dim Liste As List(Of Einheit)
            If EinzelSchlag Then
                Liste = SchlagListe.Values.ToList
            Else
                Liste = Summen.Values.ToList
            End If

            ' Each block uses four rows: label row StartRow-1, data row StartRow, yield row
            ' StartRow+1 and hidden row StartRow+2. The first block covers rows 8–11 and the next
            ' starts at row 12.
            StartRow = 9

            For Each S In Liste
                If EinzelSchlag Then
                    WS.range("A" & StartRow - 1).Value = S.Schlag.Name
                    WS.range("B" & StartRow - 1).Value = 1
                    WS.range("A" & StartRow).Value = S.Schlag.Hauptkultur.Name
                    WS.range("B" & StartRow).Value = S.Schlag.Flaeche
                    WS.range("B" & StartRow + 1).Value = S.Ertrag
                Else
                    WS.range("A" & StartRow - 1).Value = S.Kultur.Name
                    WS.range("B" & StartRow - 1).Value = 1
                    WS.range("A" & StartRow).Value = "Anzahl Schläge: " & S.SchlagListe.Count
                    WS.range("B" & StartRow).Value = S.Flaeche
                    ' Average yield over the crop's fields. Because this is Double division, a
                    ' total area of 0 gives NaN or Infinity instead of an exception.
                    WS.range("B" & StartRow + 1).Value = Math.Round(S.Ertrag / S.Flaeche, 1)
                End If
                WS.range("C" & StartRow - 1).Value = "ha"
                WS.range("C" & StartRow).Value = "ha"
                WS.range("C" & StartRow + 1).Value = "dt/ha"
                If S.HatErtrag Then
                    WS.range("A" & StartRow + 1).Value = "je Einheit (Realertrag)"
                    ' Overwrites the yield written above with the area-weighted realised yield.
                    WS.range("B" & StartRow + 1).Value = S.RealErtrag / S.ErtragFlaeche

                Else
                    WS.range("A" & StartRow + 1).Value = "je Einheit (Ertragsziel)"
                End If

                WS.range("D" & StartRow).Value = S.MMtec
                WS.range("E" & StartRow).Value = S.BEtec
                WS.range("F" & StartRow).Value = S.ZF
                WS.range("G" & StartRow).Value = S.BE
                WS.range("H" & StartRow).Value = S.Beize
                WS.range("I" & StartRow).Value = S.PStec
                WS.range("J" & StartRow).Value = S.PS
                WS.range("K" & StartRow).Value = S.MDtec
                WS.range("L" & StartRow).Value = S.MD
                WS.range("M" & StartRow).Value = S.WDtec
                WS.range("N" & StartRow).Value = S.WD
                ' Irrigation technique and water cost share column O.
                WS.range("O" & StartRow).Value = S.WAtec + S.WA
                WS.range("P" & StartRow).Value = S.ERtec
                ' Column Q holds net other costs, which is costs minus income.
                WS.range("Q" & StartRow).Value = S.SoKost + (S.SoErtrag * -1)
                WS.range("R" & StartRow).Value = S.Lohn + S.LohnHelfer
                WS.range("X" & StartRow).Value = S.ER
                WS.Range("A" & StartRow + 2 & ":" & "Z" & StartRow + 2).EntireRow.Hidden = True
                ' The same row numbers are hidden on the "Ergebnis" sheet, so its layout must
                ' match the block rows used here.
                ES.Range("A" & StartRow + 2 & ":" & "Z" & StartRow + 2).EntireRow.Hidden = True
                StartRow += 4
            Next

        End Sub

        ''' <summary>
        ''' Accumulator for one field or one crop. Every amount starts at 0 and is only ever
        ''' increased while bookings are walked.
        ''' </summary>
        Public Class Einheit

            ''' <summary>
            ''' Filled only in per-crop mode, and used there for the field count and for Flaeche.
            ''' </summary>
            Public Property SchlagListe As New List(Of Schlaege.Schlag)
            Public Property Ertrag As Double
            Public Property RealErtrag As Double
            Public Property Schlag As Schlag
            Public Property Kultur As Kultur
            ''' <summary>
            ''' Recomputed on each read from the listed fields, so it is 0 in per-field mode.
            ''' </summary>
            Public ReadOnly Property Flaeche As Double
                Get
                    Return Me.SchlagListe.Sum(Function(S) S.Flaeche)
                End Get
            End Property
            Public Property ErtragFlaeche As Double
            Public Property MMtec As Double
            Public Property BE As Double
            Public Property ZF As Double
            Public Property Beize As Double
            Public Property BEtec As Double
            Public Property PS As Double
            Public Property PStec As Double
            Public Property MD As Double
            Public Property MDtec As Double
            Public Property WD As Double
            Public Property WDtec As Double
            Public Property WA As Double
            Public Property WAtec As Double
            Public Property ERtec As Double
            Public Property ER As Double
            Public Property SoKost As Double
            Public Property SoErtrag As Double
            Public Property Lohn As Double
            Public Property LohnHelfer As Double
            Public Property ZinsSatz As Double
            Public Property ZinsMonate As Double

            ''' <summary>
            ''' Set when at least one harvest booking was counted for this unit.
            ''' </summary>
            Public Property HatErtrag As Boolean


        End Class

    End Class
End Namespace
