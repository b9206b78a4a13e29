' Per-field helpers evaluate a Schlag's booking assignments for fertiliser-planning inputs:
' whether the main crop is mostly cabbage, organic fertilisation from earlier seasons, how a catch
' crop was grown and handled, and booking counts per area. OrganischeVorjahresduengung walks
' backwards from this record through the Vorschlag chain and collects qualifying booking details
' into an Organische3JahresDuengerWerte. ZwischenfruchtAnbau classifies the catch crop from sowing
' details and the next later booking on the same field. BuchungsZahlenAb groups assignments by
' area and stores their counts.
Imports Datenmodel.Buchen
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Kulturen

Namespace GrundDaten
    Partial Public Class Schlaege
        Inherits DatenMaster
        Partial Public Class Schlag
            Inherits SchlagSatzMaster

            ''' <summary>
            ''' Applies only when Hauptkultur.AltId is 399 and a SatzListe exists, and otherwise
            ''' returns Nothing. It compares the summed area of displayed sets whose culture is
            ''' Kohlgemüse with the summed area of the other displayed sets. For example, 1.2 ha
            ''' cabbage against 0.8 ha other gives True, and equal areas give False.
            ''' </summary>
            Public Function VorKulturGemüseIstKohl() As Boolean?
                ' Kohlgemüse nur Kohlgemüse
                If Hauptkultur.AltId = 399 AndAlso SatzListe IsNot Nothing Then
                    Return SatzListe.Where(Function(S) S.Anzeigen AndAlso S.Kultur.KohlGemuese).Sum(Function(S) S.Flaeche) > SatzListe.Where(Function(S) S.Anzeigen AndAlso Not S.Kultur.KohlGemuese).Sum(Function(S) S.Flaeche)
                End If
                Return Nothing
            End Function

            ''' <summary>
            ''' Collects organic fertiliser details from this season and up to three earlier ones
            ''' into one result. Details whose fertiliser has no reference type are not added; the
            ''' fertiliser goes into FehlerhafteDuenger instead. ZFAnbau decides whether this
            ''' season's own slurry-type bookings count.
            ''' </summary>
            Public Function OrganischeVorjahresduengung(ZFAnbau As Boolean) As Organische3JahresDuengerWerte
                Dim Ergebnis As New Organische3JahresDuengerWerte
                Dim Iterator As Schlag = Me
                ' With Erntejahr E, records of seasons E down to E-3 are visited, newest first.
                ' The walk also ends early when a record has no predecessor.
                Do Until Iterator Is Nothing OrElse Iterator.Erntejahr < Erntejahr - 3
                    ' Grundsätzlich alle wirtschaftsdünger vom vorjahr
                    For Each WD As BuchungsZuordnung In Iterator.BuchungsZuordnungen.Values.Where(Function(Z) Z.Datum.Year < Me.Erntejahr AndAlso Z.Anzeigen AndAlso Z.Sammelbuchung.Anzeigen AndAlso Z.Sammelbuchung.Bereich = Buchen.BuchungsBereich.Wirtschaftsdünger)
                        ' Only Wirtschaftsdünger assignments dated before calendar year E reach
                        ' this loop. Every detail of their collective booking is examined, but
                        ' deleted details, collective bookings or assignments are skipped.
                        For Each Detail As BuchungsDetailElementMaster In WD.Sammelbuchung.Details
                            If Not Detail.geloescht AndAlso Not Detail.Sammelbuchung.geloescht AndAlso Not WD.geloescht Then
                                Dim WDDet As WirtschaftsDuenger = TryCast(Detail.Mittel, WirtschaftsDuenger)
                                ' The share is the applied area divided by that season's field
                                ' area, capped at 1. For example, 2 ha applied on a 4 ha field
                                ' gives 0.5, and 5 ha on 4 ha gives 1.
                                Dim Anteil As Double = WD.Einsatzflaeche / Iterator.Flaeche
                                If Anteil > 1 Then Anteil = 1
                                If WDDet.ReferenzTyp IsNot Nothing Then
                                    ' The compost window is measured from the data model's
                                    ' AktuellesJahr, not from Erntejahr. Compost booked in any
                                    ' visited season qualifies if its year is no more than three
                                    ' below that year.
                                    If WDDet.ReferenzTyp.IstKompost AndAlso WD.Datum.Year >= parent.Datenmodel.AktuellesJahr - 3 Then
                                        Ergebnis.DetailListe.Add(New Organische3JahresDuengerWerte.DetailDaten With {.Detail = Detail, .Typ = Organische3JahresDuengerWerte.DetailDaten.BMTyp.Kompost, .Anteil = Anteil, .Datum = WD.Datum})
                                    ElseIf WDDet.ReferenzTyp.IstHufFestmist Then
                                        ' Solid hoof-animal manure counts when it is dated after
                                        ' 15 months before 1 January of E, which is after 1
                                        ' October of year E-2.
                                        Dim MistDatum As Date = DateAdd(DateInterval.Month, -15, CDate("1.1." & Erntejahr))
                                        If WD.Datum > MistDatum Then
                                            Ergebnis.DetailListe.Add(New Organische3JahresDuengerWerte.DetailDaten With {.Detail = Detail, .Typ = Organische3JahresDuengerWerte.DetailDaten.BMTyp.GülleMist, .Anteil = Anteil, .Datum = WD.Datum})
                                        End If
                                    Else
                                        ' Continue For moves on to the next detail. Slurry-type
                                        ' bookings held on this season's own record are ignored
                                        ' unless ZFAnbau is set.
                                        If Iterator Is Me AndAlso Not ZFAnbau Then Continue For
                                        ' Other manure counts only when dated in the calendar year
                                        ' before E, whichever record holds it.
                                        If WD.Datum.Year = Me.Erntejahr - 1 Then
                                            Ergebnis.DetailListe.Add(New Organische3JahresDuengerWerte.DetailDaten With {.Detail = Detail, .Typ = Organische3JahresDuengerWerte.DetailDaten.BMTyp.GülleMist, .Anteil = Anteil, .Datum = WD.Datum})
                                        End If
                                    End If
                                Else
                                    ' The fertiliser is recorded once even if several details
                                    ' refer to it.
                                    If Not Ergebnis.FehlerhafteDuenger.Contains(WDDet) Then Ergebnis.FehlerhafteDuenger.Add(WDDet)
                                End If
                            End If
                        Next
                    Next

                    ' Pasture and organic mineral fertiliser are taken only from this season's
                    ' record and the previous one.
                    If Iterator.Erntejahr >= Erntejahr - 1 Then
                        ' Alle Weidetage
                        For Each WE As BuchungsZuordnung In Iterator.BuchungsZuordnungen.Values.Where(Function(Z) Z.Datum.Year < Me.Erntejahr AndAlso Z.Anzeigen AndAlso Z.Sammelbuchung.Bereich = Buchen.BuchungsBereich.Weide)
                            ' Pasture details are added without a share or date, so those fields
                            ' keep their defaults.
                            If WE.geloescht OrElse WE.Sammelbuchung.geloescht Then Continue For
                            For Each Detail As BuchungsDetailElementMaster In WE.Sammelbuchung.Details
                                Ergebnis.DetailListe.Add(New Organische3JahresDuengerWerte.DetailDaten With {.Detail = Detail, .Typ = Organische3JahresDuengerWerte.DetailDaten.BMTyp.WeideDung})
                            Next
                        Next

                        ' Alle MdDts
                        For Each MD As BuchungsZuordnung In Iterator.BuchungsZuordnungen.Values.Where(Function(Z) Z.Datum.Year < Me.Erntejahr AndAlso Z.Anzeigen AndAlso Z.Sammelbuchung.Anzeigen AndAlso Z.Sammelbuchung.Status = Buchen.BuchungsStatus.Gebucht)
                            ' This loop is not limited to one booking area: every displayed,
                            ' booked assignment dated before year E is scanned. The cast below
                            ' keeps only details whose agent is an organic MineralDuenger.
                            For Each WD As BuchungsDetailElementMaster In MD.Sammelbuchung.Details
                                If WD.geloescht OrElse WD.Sammelbuchung.geloescht Then Continue For
                                Dim MDDet As MineralDuenger = TryCast(WD.Mittel, MineralDuenger)
                                Dim Anteil As Double = MD.Einsatzflaeche / Iterator.Flaeche
                                If Anteil > 1 Then Anteil = 1
                                If MDDet IsNot Nothing AndAlso MDDet.Organisch Then
                                    Ergebnis.DetailListe.Add(New Organische3JahresDuengerWerte.DetailDaten With {.Detail = WD, .Typ = Organische3JahresDuengerWerte.DetailDaten.BMTyp.OrganischerHD, .Anteil = Anteil})
                                End If
                            Next
                        Next
                    End If

                    ' A record whose Vorschlag points to itself would otherwise make the loop run
                    ' forever.
                    If Iterator Is Iterator.Vorschlag Then Exit Do
                    Iterator = Iterator.Vorschlag
                Loop
                Return Ergebnis
            End Function

            ''' <summary>
            ''' Starts from keine, and every qualifying sowing detail overwrites the result, so the
            ''' last match found wins. A detail qualifies when it is a BeDetail marked as catch crop
            ''' and its agent is a Zwischenfrucht.
            ''' </summary>
            Public Function ZwischenfruchtAnbau() As ZwischenfruchtAnbau
                Dim Ergebnis As ZwischenfruchtAnbau = Global.Datenmodel.ZwischenfruchtAnbau.keine

                For Each BE As BuchungsZuordnung In BuchungsZuordnungen.Values.Where(Function(Z) Z.Anzeigen AndAlso Z.Sammelbuchung.Bereich = Buchen.BuchungsBereich.Bestellung)
                    For Each Det As BuchungsDetailElementMaster In BE.Sammelbuchung.Details
                        Dim ZFDet As BeDetail = TryCast(Det, BeDetail)
                        If ZFDet IsNot Nothing AndAlso ZFDet.IstZwischenfrucht Then
                            Dim Produkt As Zwischenfrucht = TryCast(Det.Mittel, Zwischenfrucht)
                            If Produkt IsNot Nothing Then
                                ' Removal of the catch crop decides the result at once, split only
                                ' by legume or non-legume.
                                If ZFDet.ZwischenfruchtAbfuhr Then
                                    ' -- gemäht
                                    If Produkt.IstLegumiose Then
                                        Ergebnis = Global.Datenmodel.ZwischenfruchtAnbau.Leguminose_mit_Nutzung
                                    Else
                                        Ergebnis = Global.Datenmodel.ZwischenfruchtAnbau.NichtLegu_mit_Nutzung
                                    End If
                                Else
                                    ' Noch nicht als Gemäht angelegt
                                    ' Muss es reqhtzeitig Eingearbeitet sein
                                    Dim Datum14Tage As Date = DateAdd(DateInterval.Day, 14, BE.Sammelbuchung.FirstDate)
                                    ' Incorporation is taken as the earliest assignment on this
                                    ' field dated at least 14 days after the sowing booking's
                                    ' first date. The search ignores booking area and the Anzeigen
                                    ' flag.
                                    Dim Einarbeidatum As BuchungsZuordnung = BuchungsZuordnungen.Values.Where(Function(MM) MM.Datum >= Datum14Tage).OrderBy(Function(MM) MM.Datum).FirstOrDefault
                                    ' With no later booking, a winter-hardy crop is assumed to be
                                    ' worked in during spring, and any other crop is assumed to
                                    ' have frozen off.
                                    If Einarbeidatum Is Nothing Then
                                        If Produkt.Winterhart Then
                                            If Produkt.IstLegumiose Then
                                                Ergebnis = Global.Datenmodel.ZwischenfruchtAnbau.Leguminose_eingearbeitet_Frühjahr
                                            Else
                                                Ergebnis = Global.Datenmodel.ZwischenfruchtAnbau.NichtLegu_eingearbeitet_Frühjahr
                                            End If
                                        Else
                                            ' Gefroren im Winter -> Ohne Einarbeitung
                                            If Produkt.IstLegumiose Then
                                                Ergebnis = Global.Datenmodel.ZwischenfruchtAnbau.Leguminose_abgefroren
                                            Else
                                                Ergebnis = Global.Datenmodel.ZwischenfruchtAnbau.NichtLegu_abgefroren
                                            End If
                                        End If
                                    Else
                                        ' The month of the incorporation booking chooses the
                                        ' class. Days 1–14 of January and February to June share
                                        ' one rule, the rest of January counts as spring, and July
                                        ' to December counts as autumn.
                                        Select Case Einarbeidatum.Datum.Month
                                            Case 1
                                                ' These branches assign raw enum values chosen by
                                                ' legume and winter-hardiness: 3 or 2 for legumes
                                                ' and 7 or 6 for others.
                                                If Einarbeidatum.Datum.Day < 15 Then
                                                    ' Im Januar eingearbeitet
                                                    If Produkt.IstLegumiose Then
                                                        If Produkt.Winterhart Then
                                                            Ergebnis = 3
                                                        Else
                                                            Ergebnis = 2
                                                        End If
                                                    Else
                                                        If Produkt.Winterhart Then
                                                            Ergebnis = 7
                                                        Else
                                                            Ergebnis = 6
                                                        End If
                                                    End If
                                                Else
                                                    If Produkt.IstLegumiose Then
                                                        Ergebnis = Global.Datenmodel.ZwischenfruchtAnbau.Leguminose_eingearbeitet_Frühjahr
                                                    Else
                                                        Ergebnis = Global.Datenmodel.ZwischenfruchtAnbau.NichtLegu_eingearbeitet_Frühjahr
                                                    End If
                                                End If
                                            ' Any booking from July to December counts as autumn
                                            ' incorporation, whatever the crop's winter-hardiness.
                                            Case 7 To 12
                                                If Produkt.IstLegumiose Then
                                                    Ergebnis = Global.Datenmodel.ZwischenfruchtAnbau.Legumionse_eingearbeitet_Herbst
                                                Else
                                                    Ergebnis = Global.Datenmodel.ZwischenfruchtAnbau.NichtLegu_eingearbeitet_Herbst
                                                End If
                                            ' February to June reuses the same raw values as early
                                            ' January.
                                            Case Else
                                                If Produkt.IstLegumiose Then
                                                    If Produkt.Winterhart Then Ergebnis = 3 Else Ergebnis = 2
                                                Else
                                                    If Produkt.Winterhart Then Ergebnis = 7 Else Ergebnis = 6
                                                End If
                                        End Select
                                    End If
                                End If
                            End If
                        End If
                    Next
                Next
                ' Returns keine when no sowing detail qualifies.
                Return Ergebnis
            End Function

            ' Bei besonderen Fristen
            Public Function BuchungsZahlenAb(Optional Datum As Date? = Nothing) As BuchungsAnzahlen
                ' Counts booking assignments per booking area into the Real field of the matching
                ' BuchungsAnzahlen entry.
                Dim Ergebnis As New BuchungsAnzahlen
                ' Declared without a type, so the query result is of type Object, and the group
                ' members Bereich and ANZ are resolved late-bound at run time. This is also why
                ' the lower-case anz below still resolves.
                Dim Gruppen
                ' With a date, every assignment on or after it is counted, whatever its display
                ' flag or status. Without a date, only displayed assignments whose collective
                ' booking is displayed and booked are counted.
                If Datum IsNot Nothing Then
                    Gruppen = From B In BuchungsZuordnungen.DataCollection Where B.Datum >= Datum Group By Bereich = B.Sammelbuchung.Bereich Into BER = Group, ANZ = Count()
                Else
                    Gruppen = From B In BuchungsZuordnungen.DataCollection Where B.Anzeigen And B.Sammelbuchung.Anzeigen And B.Sammelbuchung.Status = BuchungsStatus.Gebucht Group By Bereich = B.Sammelbuchung.Bereich Into BER = Group, ANZ = Count()
                End If
                ' Areas not listed here leave their entries at default values, and so do areas
                ' with no assignments.
                For Each Bereich In Gruppen
                    If Bereich.Bereich = BuchungsBereich.Wassergabe Then
                        Ergebnis.WA.Real = Bereich.ANZ
                    ElseIf Bereich.Bereich = BuchungsBereich.Mechanisch Then
                        Ergebnis.MM.Real = Bereich.ANZ
                    ElseIf Bereich.Bereich = BuchungsBereich.Bestellung Then
                        Ergebnis.BE.Real = Bereich.ANZ
                    ElseIf Bereich.Bereich = BuchungsBereich.Ernte Then
                        Ergebnis.ER.Real = Bereich.ANZ
                    ElseIf Bereich.Bereich = BuchungsBereich.Pflanzenschutz Then
                        Ergebnis.PS.Real = Bereich.ANZ
                    ElseIf Bereich.Bereich = BuchungsBereich.Mineraldüngung Then
                        Ergebnis.MD.Real = Bereich.ANZ
                    ElseIf Bereich.Bereich = BuchungsBereich.Weide Then
                        Ergebnis.WE.Real = Bereich.ANZ
                    ElseIf Bereich.Bereich = BuchungsBereich.Wirtschaftsdünger Then
                        Ergebnis.WD.Real = Bereich.ANZ
                    ElseIf Bereich.Bereich = BuchungsBereich.Kontrolle Then
                        Ergebnis.KO.Real = Bereich.ANZ
                    ElseIf Bereich.Bereich = BuchungsBereich.ArtenReichtum Then
                        Ergebnis.AG.Real = Bereich.ANZ
                    ElseIf Bereich.Bereich = BuchungsBereich.Beratung Then
                        Ergebnis.BR.Real = Bereich.ANZ
                    ElseIf Bereich.Bereich = BuchungsBereich.NminWert Then
                        Ergebnis.Nmin.Real = Bereich.anz
                    ElseIf Bereich.Bereich = BuchungsBereich.SonstigeKosten Then
                        Ergebnis.SO.Real = Bereich.anz
                    End If
                Next
                Return Ergebnis
            End Function
        End Class
    End Class
End Namespace
