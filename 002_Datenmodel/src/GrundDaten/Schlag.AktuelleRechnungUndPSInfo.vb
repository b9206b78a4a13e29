' The partial Schlag class derives per-field summaries from its fertilizer-demand calculations and
' booking assignments. AktuelleRechnung returns either the newest displayed calculation or, when
' the main crop has several demand values, a new record summing them. PSInfo builds its
' plant-protection summary once and keeps it until the setter replaces it: waiting times, copper
' per area, and per-product treatment counts with restrictions. The advice-note members read and
' set the Gelesen flag on advisory booking details and raise a change notification for
' HatNeuBemerkungen. DuengeInfo caches fertilizer information, rebuilds it when a setting changes,
' and refreshes the supply classes on every read.
Imports Datenmodel.Buchen
Imports Datenmodel.Flächen
Imports Datenmodel.Düngung

Namespace GrundDaten
    Partial Public Class Schlaege
        Inherits DatenMaster


        ''' <summary>
        ''' Repräsentiert den Schlägen aus Sicht der Datenbank
        ''' </summary>
        Partial Public Class Schlag
            Inherits SchlagSatzMaster


#Region "Aktuelle Düngerechnung ermitteln: Gemeinsamer Dünensatz bei mehreren BW und reguläre Rechnung bei einzelnen Bw"
            Public ReadOnly Property AktuelleRechnung As DungBedarfswerte.DuengeBedarf
                Get
                    ' If Hauptkultur is Nothing, the null-conditional yields Nothing, which If
                    ' treats as False, so the single-calculation branch runs.
                    If Hauptkultur?.MehrereBedarfswerte Then
                        ' This is the newest displayed calculation of any BedarfsArt; it may fall
                        ' outside the filtered set summed below.
                        Dim JüngsteRechung = (From R In Duegebedarfsrechnugen Where R.Anzeigen).OrderByDescending(Function(R) R.Datum).FirstOrDefault
                        ' All summed values start at zero so the nullable additions below produce
                        ' numbers rather than Nothing; Datum, Nmin and Reduzierung are taken from
                        ' contributing rows instead of being summed.
                        Dim SummenRechnung As New DungBedarfswerte.DuengeBedarf(Nothing) With {.Schlag = Me, .NBedarf100 = 0, .PBedarf = 0, .KBedarf = 0, .MgBedarf = 0, .AbfuhrK = 0, .AbfuhrP = 0, .AbfuhrMg = 0}
                        Dim HauptrechnungGefunden As Boolean
                        ' Only displayed calculations whose BedarfsArt is set and has an Id above
                        ' zero enter the sum.
                        For Each R As DungBedarfswerte.DuengeBedarf In (From BR In Duegebedarfsrechnugen Where BR.Anzeigen AndAlso BR.BedarfsArt IsNot Nothing AndAlso BR.BedarfsArt.Id > 0)
                            If R Is JüngsteRechung Then HauptrechnungGefunden = True
                            SummenRechnung.NBedarf100 += R.NBedarf100
                            ' In VB, adding Nothing to a nullable gives Nothing, so each value is
                            ' added only when present and a single missing value does not wipe the
                            ' total.
                            If R.PBedarf.HasValue Then SummenRechnung.PBedarf += R.PBedarf
                            If R.KBedarf.HasValue Then SummenRechnung.KBedarf += R.KBedarf
                            If R.MgBedarf.HasValue Then SummenRechnung.MgBedarf += R.MgBedarf
                            If R.AbfuhrP.HasValue Then SummenRechnung.AbfuhrP += R.AbfuhrP
                            If R.AbfuhrK.HasValue Then SummenRechnung.AbfuhrK += R.AbfuhrK
                            If R.AbfuhrMg.HasValue Then SummenRechnung.AbfuhrMg += R.AbfuhrMg
                            ' Reduzierung is not summed; the last row iterated wins.
                            SummenRechnung.Reduzierung = R.Reduzierung
                            ' Datum and Nmin follow the newest contributing row, so Nmin always
                            ' belongs to the date shown.
                            If R.Datum > SummenRechnung.Datum Then ' Für den Fall, dass das Datuim aus einem anderen als dem jüngsten BW abgeleitet wird 
                                SummenRechnung.Datum = R.Datum
                                SummenRechnung.Nmin = R.Nmin
                            End If
                        Next
                        ' Example: summed rows with NBedarf100 80 and 40, plus an excluded newest
                        ' row with 30, give 150. Its Reduzierung, Nmin and Datum then override
                        ' whatever the loop set.
                        If Not HauptrechnungGefunden AndAlso Not JüngsteRechung Is Nothing Then ' Hauptrechung wurde evtl. unterdrückt: Wird trotzdem addiert, da sich die Summe sonst nur auf einen BW bezieht
                            SummenRechnung.NBedarf100 += JüngsteRechung.NBedarf100
                            If JüngsteRechung.PBedarf.HasValue Then SummenRechnung.PBedarf += JüngsteRechung.PBedarf
                            If JüngsteRechung.KBedarf.HasValue Then SummenRechnung.KBedarf += JüngsteRechung.KBedarf
                            If JüngsteRechung.MgBedarf.HasValue Then SummenRechnung.MgBedarf += JüngsteRechung.MgBedarf
                            If JüngsteRechung.AbfuhrP.HasValue Then SummenRechnung.AbfuhrP += JüngsteRechung.AbfuhrP
                            If JüngsteRechung.AbfuhrK.HasValue Then SummenRechnung.AbfuhrK += JüngsteRechung.AbfuhrK
                            If JüngsteRechung.AbfuhrMg.HasValue Then SummenRechnung.AbfuhrMg += JüngsteRechung.AbfuhrMg
                            SummenRechnung.Reduzierung = JüngsteRechung.Reduzierung
                            SummenRechnung.Nmin = JüngsteRechung.Nmin
                            SummenRechnung.Datum = JüngsteRechung.Datum
                        End If
                        ' The sum is rejected as implausible if N or P exceeds 1000 in absolute
                        ' value, or if N+P+K is not positive. Example: N 120, P 30, K −200 gives
                        ' −50, so Nothing is returned.
                        If Not (Math.Abs(SummenRechnung.NBedarf100) > 1000 OrElse (SummenRechnung.PBedarf IsNot Nothing AndAlso Math.Abs(SummenRechnung.PBedarf.Value) > 1000)) AndAlso ((SummenRechnung.NBedarf100 + SummenRechnung.PBedarf + SummenRechnung.KBedarf) > 0) Then
                            Return SummenRechnung
                        Else
                            Return Nothing
                        End If
                    Else
                        ' With one demand value, the newest displayed calculation is returned as
                        ' is, or Nothing when there is none.
                        Return (From R In Duegebedarfsrechnugen Where R.Anzeigen).OrderByDescending(Function(R) R.Datum).FirstOrDefault
                    End If
                End Get
            End Property
#End Region


            ''' <summary>
            ''' The summary is computed on first read and cached in _PSInfo; later booking changes
            ''' are not reflected until the setter replaces it.
            ''' </summary>
            Public Property PSInfo As PSInformationen
                Get
                    If _PSInfo Is Nothing Then
                        _PSInfo = New PSInformationen
                        ' Wartezeiten eintragen
                        _PSInfo.Wartezeit = (From B In BuchungsZuordnungen.DataCollection Where B.Anzeigen AndAlso B.Sammelbuchung.Bereich = BuchungsBereich.Pflanzenschutz Select B.Sammelbuchung.WarteZeit).Max
                        ' Max picks the latest waiting date among displayed plant-protection
                        ' bookings.
                        _PSInfo.WartezeitF = (From B In BuchungsZuordnungen.DataCollection Where B.Anzeigen AndAlso B.Sammelbuchung.Bereich = BuchungsBereich.Pflanzenschutz Select B.Sammelbuchung.WarteZeitF).Max
                        If _PSInfo.Wartezeit IsNot Nothing Then
                            ' WartezeitAktiv compares against the current time only when the cache
                            ' is built, so it does not flip later by itself.
                            _PSInfo.WartezeitAktiv = _PSInfo.Wartezeit.Value > Now
                        End If
                        ' Copper is summed across all displayed bookings, not only plant
                        ' protection, each divided by this field's area. Example: 2 and 1 on a 4
                        ' ha field give 0.75.
                        _PSInfo.KupferMenge = (From B In BuchungsZuordnungen.DataCollection Where B.Anzeigen AndAlso B.Sammelbuchung.Anzeigen Select B.Kupfer / Me.Flaeche).Sum
                        For Each BZO As BuchungsZuordnung In BuchungsZuordnungen.DataCollection
                            If BZO.Anzeigen AndAlso BZO.Sammelbuchung.Anzeigen Then ' Buchung selbst und damit auch die Zusammenfassung des Schlages ungülig
                                For Each D As Buchen.BuchungsDetailElementMaster In BZO.Sammelbuchung.Details
                                    ' Deleted details are ignored for counts, dates and
                                    ' restrictions.
                                    If D.geloescht Then Continue For
                                    Dim PD As PsDetail = TryCast(D, PsDetail)
                                    If PD IsNot Nothing Then
                                        Dim PM As Betriebsmittel.PsMittel = TryCast(D.Mittel, Betriebsmittel.PsMittel)
                                        If PM IsNot Nothing Then
                                            ' The first detail seen for a product creates its
                                            ' entry. MaximalZahl comes from that detail's
                                            ' Ind1.MaxAnwendung, or 0 when it is missing, and is
                                            ' not updated by later details.
                                            If Not _PSInfo.Behandlungen.ContainsKey(PM) Then
                                                Dim LeserMaxAnwendung As Integer? = PD?.Ind1?.MaxAnwendung
                                                If LeserMaxAnwendung Is Nothing Then LeserMaxAnwendung = 0
                                                Dim NeuBehandlung As New PSInformationen.BehandlungsWert With {.Mittel = PM, .MaximalZahl = LeserMaxAnwendung}
                                                _PSInfo.Behandlungen.Add(PM, NeuBehandlung)
                                                ' The product's own restrictions are collected once,
                                                ' when its entry is created; only those flagged
                                                ' IstSFAuflage are kept, and each one sets
                                                ' HatAuflagen.
                                                For Each A In PM.Auflagen
                                                    If A.PSAuflage.IstSFAuflage AndAlso Not NeuBehandlung.Auflagen.Contains(A.PSAuflage) Then
                                                        NeuBehandlung.Auflagen.Add(A.PSAuflage)
                                                        _PSInfo.HatAuflagen = True
                                                    End If
                                                Next

                                            End If
                                            Dim LeserBH As PSInformationen.BehandlungsWert = _PSInfo.Behandlungen(PM)
                                            ' Each detail adds the treated share of the field,
                                            ' rounded to two decimals. Example: 3 ha of a 4 ha
                                            ' field adds 0.75, and two such bookings give 1.5
                                            ' treatments.
                                            LeserBH.Behandlungen += Math.Round(BZO.Einsatzflaeche / BZO.Schlag.Flaeche, 2)
                                            ' The entry keeps the date of the latest booking that
                                            ' used the product.
                                            If BZO.Datum > LeserBH.Datum Then LeserBH.Datum = BZO.Datum

                                            ' Restrictions from Ind1 and Ind2 are merged into the
                                            ' product entry without duplicates.
                                            If PD.Ind1 IsNot Nothing Then
                                                For Each AZO In PD.Ind1.Auflagen
                                                    If AZO.PSAuflage.IstSFAuflage AndAlso Not LeserBH.Auflagen.Contains(AZO.PSAuflage) Then
                                                        LeserBH.Auflagen.Add(AZO.PSAuflage)
                                                        _PSInfo.HatAuflagen = True
                                                    End If
                                                Next
                                            End If
                                            If PD.Ind2 IsNot Nothing Then
                                                For Each AZO In PD.Ind2.Auflagen
                                                    If AZO.PSAuflage.IstSFAuflage AndAlso Not LeserBH.Auflagen.Contains(AZO.PSAuflage) Then
                                                        LeserBH.Auflagen.Add(AZO.PSAuflage)
                                                        _PSInfo.HatAuflagen = True
                                                    End If
                                                Next
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        Next

                    End If
                    Return _PSInfo
                End Get
                Set(value As PSInformationen)
                    ' Assigning Nothing forces a full rebuild on the next read.
                    _PSInfo = value
                End Set
            End Property
            Public ReadOnly Property HatNeuBemerkungen As Boolean
                Get
                    ' Only displayed advisory bookings count, and only their first detail's
                    ' Gelesen flag is checked.
                    Return (From B In BuchungsZuordnungen.DataCollection Where B.Anzeigen AndAlso B.Sammelbuchung.Bereich = BuchungsBereich.Beratung AndAlso B.Sammelbuchung.Details.Count > 0 AndAlso Not CType(B.Sammelbuchung.Details(0), BeratungsDetails.BeratungsDetail).Gelesen).Count > 0
                End Get
            End Property
            Public Sub NeuBemerkungenAnzeigen()
                ' This raises the notification only, so bound views re-read the computed property.
                OnPropertyChanged("HatNeuBemerkungen")
            End Sub
            Public Sub BemerkungGelesenMarkieren()
                ' All advisory bookings are processed, including ones not displayed, and every
                ' unread BeratungsDetail is marked and saved individually.
                For Each B In BuchungsZuordnungen.DataCollection
                    If B.Sammelbuchung.Bereich = BuchungsBereich.Beratung Then
                        For Each D In B.Sammelbuchung.Details
                            Dim BD As BeratungsDetails.BeratungsDetail = TryCast(D, BeratungsDetails.BeratungsDetail)
                            If BD IsNot Nothing AndAlso Not BD.Gelesen Then
                                BD.Gelesen = True
                                BD.Speichern(True, True)
                            End If
                        Next
                    End If
                Next
                ' The notification comes after all details are saved, so the flag is re-read once.
                OnPropertyChanged("HatNeuBemerkungen")
            End Sub
            Public ReadOnly Property DuengeInfo As DuengeInformationen
                Get
                    If _DuengeInfo Is Nothing Then
                        ' The info is built once via GetDungInfos(0) and then reused.
                        _DuengeInfo = GetDungInfos(0)
                    ElseIf _DuengeInfo.AbfuhrAnstattEntzug <> Me.Datenmodel.AktuelleSettings.AbfuhrAnstattEnzug Then
                        _DuengeInfo = GetDungInfos(0)
                    End If
                    ' Supply classes are refreshed on every read. K and P are set only when both
                    ' classes exist; otherwise all three show "(-)". A missing Mg class leaves the
                    ' previous VersorgungMg unchanged.
                    If BUwerte IsNot Nothing AndAlso BUwerte.PKlasseAusgabe IsNot Nothing AndAlso BUwerte.KKlasseAusgabe IsNot Nothing Then
                        _DuengeInfo.VersorgungK = BUwerte.KKlasseAusgabe.Id
                        _DuengeInfo.VersorgungP = BUwerte.PKlasseAusgabe.Id
                        If BUwerte.MgKlasseAusgabe IsNot Nothing Then _DuengeInfo.VersorgungMg = BUwerte.MgKlasseAusgabe.Id
                    Else
                        _DuengeInfo.VersorgungK = "(-)"
                        _DuengeInfo.VersorgungMg = "(-)"
                        _DuengeInfo.VersorgungP = "(-)"
                    End If
                    Return _DuengeInfo
                End Get
            End Property
        End Class
    End Class

End Namespace
