' Writes a yearly nitrogen and phosphorus summary for the current farm into a late-bound Excel
' worksheet, doing all of its work in the constructor. Fields and bookings of the given harvest
' year are filtered by farm and visibility and, when NurRotesGebiet is set, to fields in the
' nitrate area. Demand, fertiliser inputs by kind, grazing input, the farm's own manure stock and
' legume N are summed into local accumulators, and the sums are written to fixed cells. Alongside,
' a StringBuilder collects semicolon-separated trace lines, which go to the clipboard on the UI
' thread only in support configuration.
Imports Datenmodel
Imports Datenmodel.DModell
Imports Datenmodel.GrundDaten.Schlaege
Imports Datenmodel.Betriebsmittel

Namespace ExportExcel
Class NaehrstoffJahr
    Inherits ViewModelMaster

    ''' <summary>
    ''' xWS is late-bound, so each range and Value call is resolved at run time and needs a
    ''' worksheet laid out with these cell addresses.
    ''' </summary>
    Sub New(xWS As Object, Jahr As Integer, NurRotesGebiet As Boolean)
        xWS.range("C2").Value = Jahr
        xWS.range("D2").Value = Now.Date
        Dim builder = New Text.StringBuilder

        xWS.range("D7").Value = DModell.AktuellerBetrieb.BetriebsNummer
        xWS.range("D7").Value = DModell.AktuellerBetrieb.Name
        xWS.range("D8").Value = DModell.AktuellerBetrieb.Kontakt.Strasse
        xWS.range("D9").Value = DModell.AktuellerBetrieb.Kontakt.PLZ & " " & DModell.AktuellerBetrieb.Kontakt.Ort

        Dim TBetriebsFlaeche As Double
        If NurRotesGebiet Then
            ' The area in E11 counts only fields with NutzNummer 0 whose main crop category key is
            ' not "X". The field list built below has neither filter, so demand can cover more
            ' area than E11 shows.
            TBetriebsFlaeche = (From S In DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Erntejahr = Jahr AndAlso S.Nitratgebiet AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Anzeigen AndAlso S.NutzNummer = 0 AndAlso S.Hauptkultur.Kulturgruppe.KulturKategorie.Key <> "X").Sum(Function(S) S.Flaeche)
        Else
            TBetriebsFlaeche = (From S In DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Erntejahr = Jahr AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Anzeigen AndAlso S.NutzNummer = 0 AndAlso S.Hauptkultur.Kulturgruppe.KulturKategorie.Key <> "X").Sum(Function(S) S.Flaeche)
        End If


        If NurRotesGebiet Then
            xWS.range("C11").Value = "Fläche in Nitratgebiet in ha:"
            xWS.range("J7").Value = "(Nitratgebiet)"

        End If
        xWS.range("E11").Value = TBetriebsFlaeche
        'Schläge ausschreiben

        Dim schlaege As List(Of Schlag)
        ' Sorting by SchlagNr only fixes the order of the trace lines, since the sums do not
        ' depend on order.
        If NurRotesGebiet Then
            schlaege = (From S In DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Erntejahr = Jahr AndAlso S.Nitratgebiet _
            AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Anzeigen).OrderBy(Function(S) S.SchlagNr).ToList
        Else
            schlaege = (From S In DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Erntejahr = Jahr _
             AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Anzeigen).OrderBy(Function(S) S.SchlagNr).ToList
        End If

        Dim NBedarf As Double
        Dim PBedarf As Double

        Dim WDNbilanz As Double
        Dim WDBilanz As Double
        Dim KOBilanz As Double
        Dim GRBilanz As Double
        Dim KOPges As Double
        Dim GRPges As Double
        Dim Mineral As Double
        Dim BlattDNges As Double
        Dim Organisch As Double
        Dim MINpges As Double

        Dim BlattDpges As Double
        Dim Opges As Double
        Dim WeideNbilanz As Double
        Dim WeidePbilanz As Double

        For Each S As Schlag In schlaege

            ' A field with sub-entries is summed per sub-entry, using each sub-entry's own area. A
            ' field without them uses its whole area and is the only case that writes a trace
            ' line.
            If S.SatzListe IsNot Nothing AndAlso S.SatzListe.Count > 0 Then

                For Each SS In S.SatzListe
                    ' A sub-entry without its own demand data falls back to the field's DuengeInfo
                    ' but still multiplies by the sub-entry's area. For example, a field N demand
                    ' of 180 on a 2.5 sub-area adds 450 to NBedarf.
                    If SS.DuengeInfo IsNot Nothing AndAlso SS.DuengeInfo.BedarfsWert IsNot Nothing Then
                        If SS.DuengeInfo.BedarfsWert.NBedarf IsNot Nothing Then
                            NBedarf += SS.DuengeInfo.BedarfsWert.NBedarf * SS.Flaeche
                        End If
                        If SS.DuengeInfo.PBedarf IsNot Nothing Then
                            PBedarf += SS.DuengeInfo.PBedarf * SS.Flaeche
                        End If

                    Else
                        If S.DuengeInfo IsNot Nothing AndAlso S.DuengeInfo.BedarfsWert IsNot Nothing Then
                            If S.DuengeInfo.BedarfsWert.NBedarf IsNot Nothing Then
                                NBedarf += S.DuengeInfo.BedarfsWert.NBedarf * SS.Flaeche
                            End If
                            If S.DuengeInfo.PBedarf IsNot Nothing Then
                                PBedarf += S.DuengeInfo.PBedarf * SS.Flaeche
                            End If
                        End If
                    End If

                Next

            Else
                If S.DuengeInfo IsNot Nothing AndAlso S.DuengeInfo.BedarfsWert IsNot Nothing Then
                    builder.AppendLine($"{S.Name};{S.Flaeche};{S.DuengeInfo.BedarfsWert.NBedarf};{If(S.DuengeInfo.PBedarf, 0)}")

                    If S.DuengeInfo.BedarfsWert.NBedarf IsNot Nothing Then
                        NBedarf += S.DuengeInfo.BedarfsWert.NBedarf * S.Flaeche
                    End If
                    If S.DuengeInfo.PBedarf IsNot Nothing Then
                        PBedarf += S.DuengeInfo.PBedarf * S.Flaeche
                    End If

                End If

            End If


        Next
        xWS.range("I10").Value = NBedarf
        xWS.range("L10").Value = PBedarf



        'Nährstoff Bilanz Geduengt

        Dim Buchungen As List(Of Datenmodel.Buchen.BuchungsZuordnung)


        If NurRotesGebiet Then
            ' Bookings are filtered through their field, so the year, nitrate-area and farm rules
            ' match the field query above.
            Buchungen = DModell.Buchungen.BuchungsZuordnungen.BuchungsZuordnungsListe.Values.Where(Function(B) B.Schlag.Erntejahr = Jahr AndAlso B.Schlag.Nitratgebiet AndAlso B.Anzeigen _
                                                                                                     AndAlso B.Schlag.Betrieb Is DModell.AktuellerBetrieb).ToList
        Else
            Buchungen = DModell.Buchungen.BuchungsZuordnungen.BuchungsZuordnungsListe.Values.Where(Function(B) B.Schlag.Erntejahr = Jahr AndAlso B.Anzeigen _
                                                                                                     AndAlso B.Schlag.Betrieb Is DModell.AktuellerBetrieb).ToList

        End If

        For Each B In Buchungen
            For Each D In B.Sammelbuchung.Details
                ' A detail counts only when the booking, its collective booking and the detail
                ' itself are all visible.
                If B.Anzeigen AndAlso B.Sammelbuchung.Anzeigen AndAlso D.Anzeigen Then
                    If TypeOf D Is Buchen.WdDetail Then

                        ' Only manure details are skipped for catch-crop bookings; mineral and
                        ' grazing details of the same booking still count.
                        If Not B.ZuZwischenfrucht Then
                            Dim WirtschaftsDuenger As WirtschaftsDuenger = CType(D.Mittel, WirtschaftsDuenger)

                            ' Manure with no reference type, or with a reference type that is
                            ' neither compost nor digestate, goes into the manure totals (row 18).
                            If WirtschaftsDuenger.ReferenzTyp Is Nothing Then

                                'WD
                                builder.AppendLine($"WD;{WirtschaftsDuenger.Nwirksam(B.Schlag)};{B.Einsatzflaeche};{D.GrundMenge / 1000}")
                                ' Manure amounts are divided by 1000. For example, an effective N
                                ' of 3 on 2 of area with a base amount of 20000 adds 3 × 2 × 20 =
                                ' 120.
                                WDNbilanz += WirtschaftsDuenger.Nwirksam(B.Schlag) * B.Einsatzflaeche * D.GrundMenge / 1000
                                WDBilanz += WirtschaftsDuenger.PGehalt * B.Einsatzflaeche * D.GrundMenge / 1000
                            Else
                                If WirtschaftsDuenger.ReferenzTyp.IstKompost Then
                                    'Kompost
                                    builder.AppendLine($"KO;{WirtschaftsDuenger.Nwirksam(B.Schlag)};{B.Einsatzflaeche};{D.GrundMenge / 1000}")

                                    KOBilanz += WirtschaftsDuenger.Nwirksam(B.Schlag) * B.Einsatzflaeche * D.GrundMenge / 1000
                                    KOPges += WirtschaftsDuenger.PGehalt * B.Einsatzflaeche * D.GrundMenge / 1000

                                ElseIf WirtschaftsDuenger.ReferenzTyp.IstGaerrest Then
                                    'Gärrest
                                    builder.AppendLine($"Gärrest;{WirtschaftsDuenger.Nwirksam(B.Schlag)};{B.Einsatzflaeche};{D.GrundMenge / 1000}")

                                    GRBilanz += WirtschaftsDuenger.Nwirksam(B.Schlag) * B.Einsatzflaeche * D.GrundMenge / 1000
                                    GRPges += WirtschaftsDuenger.PGehalt * B.Einsatzflaeche * D.GrundMenge / 1000
                                Else
                                    'WD
                                    builder.AppendLine($"WD;{WirtschaftsDuenger.Nwirksam(B.Schlag)};{B.Einsatzflaeche};{D.GrundMenge / 1000}")
                                    WDNbilanz += WirtschaftsDuenger.Nwirksam(B.Schlag) * B.Einsatzflaeche * D.GrundMenge / 1000
                                    WDBilanz += WirtschaftsDuenger.PGehalt * B.Einsatzflaeche * D.GrundMenge / 1000
                                End If


                            End If
                        End If

                    ElseIf TypeOf D Is Buchen.MdDetail Then
                        ' The cast yields Nothing when D.Mittel is Nothing, which the next check
                        ' catches. A mittel of another type would throw instead.
                        Dim MineralDuenger As MineralDuenger = CType(D.Mittel, MineralDuenger)
                        If MineralDuenger IsNot Nothing Then
                            ' Mineral fertiliser booked under plant nutrition counts as foliar
                            ' fertiliser (row 24), not as mineral N (row 17).
                            If B.Sammelbuchung.Bereich = Buchen.BuchungsBereich.Pflanznahrung Then
                                builder.AppendLine($"BlattD;{MineralDuenger.NGehalt};{B.Einsatzflaeche};{D.GrundMenge / 100}")
                                ' Mineral amounts are divided by 100, not 1000 as with manure. For
                                ' example, an N content of 27 at a base amount of 300 on 4 of area
                                ' adds 27 × 3 × 4 = 324.
                                BlattDNges += MineralDuenger.NGehalt * D.GrundMenge / 100 * B.Einsatzflaeche
                                BlattDpges += MineralDuenger.PGehalt * D.GrundMenge / 100 * B.Einsatzflaeche

                            Else

                                ' Organic fertilisers are summed into rows 20 but add no trace
                                ' line, unlike the other kinds.
                                If MineralDuenger.Organisch Then
                                    ' Ö-Dünger

                                    Organisch += MineralDuenger.NGehalt * D.GrundMenge / 100 * B.Einsatzflaeche
                                    Opges += MineralDuenger.PGehalt * D.GrundMenge / 100 * B.Einsatzflaeche
                                Else
                                    'Mineraldünger
                                    builder.AppendLine($"MD;{MineralDuenger.NGehalt};{B.Einsatzflaeche};{D.GrundMenge / 100}")

                                    Mineral += MineralDuenger.NGehalt * D.GrundMenge / 100 * B.Einsatzflaeche
                                    MINpges += MineralDuenger.PGehalt * D.GrundMenge / 100 * B.Einsatzflaeche
                                End If

                            End If

                        End If

                    ElseIf TypeOf D Is Buchen.WeideDetail Then


                        Dim WDetail = CType(D, Buchen.WeideDetail)
                        Dim Tiere As New Dictionary(Of String, Double)
                        ' The dictionary passed to the event maps the animal's code to its grazing
                        ' hours, stunden × tage.
                        Tiere.Add(WDetail.Tierart.BwCode, WDetail.Stunden * WDetail.Tage)
                        Dim Dünger As New Datenmodel.SharedTypes.WDünger
                        ' The contents come from the animal's manure data, as for the field's
                        ' grazing values: the yearly N weighted by the grazing efficiency, and P,
                        ' for the share of the year's 8760 hours. The event is raised inside the
                        ' constructor, before any handler can subscribe, so they stay as they are.
                        ' The result is per animal and is multiplied by Tierzahl below.
                        If WDetail.Tierart.DungInfo IsNot Nothing Then
                            ' For example, 10 hours on 30 days with N 100 and efficiency 0.5 gives
                            ' 100 × 0.5 × 300 / 8760 ≈ 1.71 per animal. With a Tierzahl of 20,
                            ' about 34.2 is added to WeideNbilanz.
                            Dünger.NwirkGrün = WDetail.Tierart.DungInfo.N * WDetail.Tierart.DungInfo.WeideWirksamkeit * WDetail.Stunden * WDetail.Tage / 8760
                            Dünger.P = WDetail.Tierart.DungInfo.P * WDetail.Stunden * WDetail.Tage / 8760
                        End If

                        ' Dünger goes ByRef, so a handler may overwrite or replace it, and the
                        ' values read back afterwards win over those computed above.
                        RaiseEvent BraucheDungInhalt(Tiere, Dünger)
                        Dim ss As Double = Dünger.NwirkGrün
                        Dim ppp As Double = Dünger.P

                        WeideNbilanz += ss * WDetail.Tierzahl
                        WeidePbilanz += ppp * WDetail.Tierzahl

                    End If
                End If
            Next
        Next

        ' Each accumulator starts at zero, so a kind with no bookings writes 0 rather than leaving
        ' its cell empty.
        xWS.range("I17").Value = Mineral
        xWS.range("L17").Value = MINpges
        xWS.range("I18").Value = WDNbilanz
        xWS.range("L18").Value = WDBilanz
        xWS.range("I19").Value = GRBilanz
        xWS.range("L19").Value = GRPges
        xWS.range("I20").Value = Organisch
        xWS.range("L20").Value = Opges


        'Eigener Wirtschaftsduenger und Jahreswert
        Dim WD As WirtschaftsDuenger
        ' Takes the first manure record of this farm and year whose type Id is 4. Row 21, grazing
        ' included, is written only when such a record and a visible start amount for it both
        ' exist.
        WD = (From L In DModell.Betriebsmittel.Wirtschftsduenger.WDListe.Values Where L.Betrieb Is DModell.AktuellerBetrieb AndAlso L.Jahr = Jahr AndAlso L.WirtschaftsduengerTyp.Id = 4).FirstOrDefault
        If WD IsNot Nothing Then
            Dim JahresMeng = (From BT In DModell.Betriebsmittel.JahresStartMengen.StartMengen.Values Where BT.Jahr = Jahr AndAlso BT.Betrieb Is DModell.AktuellerBetrieb AndAlso BT.Anzeigen AndAlso BT.Mittel Is WD).FirstOrDefault
            If JahresMeng IsNot Nothing Then
                ' For example, an N content of 5, an effectiveness of 60 and an amount of 1000
                ' give 5 × 60 / 100 × 1000 = 3000.
                Dim Dung As Double? = WD.NGehalt * WD.NwirkGruenland / 100 * JahresMeng.Menge
                Dim DungP As Double? = WD.PGehalt * JahresMeng.Menge
                ' Row 21 gets the larger of the grazing N and the stock N, together with the P of
                ' the same source. If Dung has no value, the lifted comparison is not True and the
                ' Else branch runs.
                If WeideNbilanz > Dung Then
                    xWS.range("I21").Value = WeideNbilanz
                    xWS.range("L21").Value = WeidePbilanz
                Else
                    xWS.range("I21").Value = Dung
                    xWS.range("L21").Value = DungP
                End If

            End If

        End If

        ' Only the first year record for this farm and year is used. Without one, I25 is left as
        ' it is.
        Dim Jahreswert = (From BT In DModell.Grunddaten.JahresWerte.JahresWertListe.Values Where BT.Betrieb Is DModell.AktuellerBetrieb And BT.Jahr = Jahr).FirstOrDefault

        xWS.range("I23").Value = KOBilanz
        xWS.range("L23").Value = KOPges
        xWS.range("I24").Value = BlattDNges
        xWS.range("L24").Value = BlattDpges
        If Jahreswert IsNot Nothing Then
            xWS.range("I25").Value = Jahreswert.NLeguminosen
        End If

        ' The trace lines are built in every run but only leave this class here.
        If DModell.IstSupportConfig Then
            SetToClipBorad(builder.ToString)
        End If
    End Sub
    ''' <summary>
    ''' The single parameter Tiere holds the animal code mapped to grazing hours. Dung is ByRef so
    ''' that handlers can return new manure content.
    ''' </summary>
    Public Event BraucheDungInhalt(Tiere As Dictionary(Of String, Double), ByRef Dung As SharedTypes.WDünger)

    ''' <summary>
    ''' Windows.Clipboard must be used on the dispatcher's thread. When called from another thread,
    ''' the method re-invokes itself through the dispatcher, where CheckAccess is then True. With no
    ''' dispatcher it writes directly from the current thread.
    ''' </summary>
    Private Sub SetToClipBorad(value As String)
        Dim Dispatcher = DModell.Dispatcher
        If Dispatcher Is Nothing OrElse Dispatcher.CheckAccess Then
            'we are on the right thread, so execute it
            Windows.Clipboard.SetText(value)
        Else
            'we are on the wrong thread, so execute it on Ui dispatcher
            Dispatcher.Invoke(New Action(Of String)(AddressOf SetToClipBorad), value)
        End If
    End Sub
End Class
End Namespace
