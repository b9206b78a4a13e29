' Computes manure amounts and nutrient loads from livestock records and sums them into one result
' entry per manure type. Rechnen walks BestandsListe and splits each herd into a grazing share and
' a housing share, using its grazing days and hours. The grazing share goes to a Weideanfall
' entry. The housing share is routed by Haltungsform.Id to a Flüssig entry, a Festmist entry, or
' both, in WDListe. Entries are looked up by Typ and created on first use, so herds of the same
' type add into the same object. WeideDungRechnen builds a separate WDünger from a map of animal
' codes, scaled to the hours of a year.
Option Explicit On
Imports System.Collections.ObjectModel
Imports Datenmodel
Imports Datenmodel.SharedTypes
Imports Datenmodel.SharedTypes.WDünger
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stammdaten.Tierarten.Tierart
Imports Datenmodel.GrundDaten.Tierbestandsdaten
Imports Datenmodel.Stammdaten.Tierarten
Imports Datenmodel.Stammdaten.StammdatenMaster

Namespace Betriebsmittel.WDRechner

''' <summary>
''' Holds the input herds and the result list as bindable collections. Rechnen fills WDListe from
''' BestandsListe, while WeideDungRechnen reads master data only and touches neither list.
''' </summary>
Public Class WDBerechnen
    Inherits ViewModellMaster
    ''' <summary>
    ''' Days per year used by every share calculation; 365 * 24 = 8760 hours is the denominator of
    ''' both the grazing share and WeideDungRechnen's scaling. It has no As clause, so it is typed
    ''' Object.
    ''' </summary>
    Private JahrTage = 365


    ''' <summary>
    ''' Result entries, with at most one per DungTyp added by Rechnen. Rechnen never clears this
    ''' list, so a second call adds onto the totals of the first.
    ''' </summary>
    Public Property WDListe As New ObservableCollection(Of WDünger)
    ''' <summary>
    ''' Input herds; each is read for Tierart (BwCode, Name, DungInfo), Haltungsform.Id, Anzahl,
    ''' Weidetage and Weidestunden.
    ''' </summary>
    Public Property BestandsListe As New ObservableCollection(Of Datenmodel.GrundDaten.Tierbestandsdaten.Tierbestand)

    ''' <summary>
    ''' Extra water that becomes the starting Menge of the Flüssig entry when that entry is first
    ''' created, so it is counted once per list, not once per herd.
    ''' </summary>
    Public Property FremdWasser As Double

    ''' <summary>
    ''' Maps each key to a Tierart by BwCode and divides its value by the 8760 hours of a year. The
    ''' result is returned, not added to WDListe. Example: value 4380 with N = 100 adds 100 * 4380 /
    ''' 8760 = 50 to Naus.
    ''' </summary>
    Public Function WeideDungRechnen(WeideGänge As Dictionary(Of String, Double)) As WDünger
        Dim Gesamt As New WDünger
        Dim JahrStunden = JahrTage * 24
        For Each AnteilTiere In WeideGänge
            'Tierart finden 
            Dim _Tierart As Tierart = DModell.Stammdaten.Tierart.MapObject.Values.FirstOrDefault(Function(T As Tierart) T.BwCode = AnteilTiere.Key)
            ' Unmatched codes and Tierarten without DungInfo are skipped silently, so an empty or
            ' unmatched dictionary returns a WDünger holding only its defaults.
            If _Tierart Is Nothing Then Continue For
            Dim Dung = _Tierart.DungInfo
            If Dung Is Nothing Then Continue For
            Gesamt.Naus += Dung.N * AnteilTiere.Value / JahrStunden
            Gesamt.P += Dung.P * AnteilTiere.Value / JahrStunden
            Gesamt.K += Dung.K * AnteilTiere.Value / JahrStunden
            Gesamt.Mg += Dung.Mg * AnteilTiere.Value / JahrStunden
            ' Name and the two Nwirk fields are assigned rather than summed, so with several
            ' animals they keep the values of the last dictionary entry enumerated.
            Gesamt.Name = Dung.Name
            ' Only NPflanzlich weights nitrogen by WeideWirksamkeit: with N = 100, value 4380 and
            ' a factor of 0.6 it adds 50 * 0.6 = 30, while Naus gets the full 50.
            Gesamt.NPflanzlich += ((Dung.N * AnteilTiere.Value) / JahrStunden) * Dung.WeideWirksamkeit
            Gesamt.NwirkAcker = Dung.WeideWirksamkeit
            Gesamt.NwirkGrün = Dung.WeideWirksamkeit
        Next
        Return Gesamt
    End Function

    ''' <summary>
    ''' Every figure for a herd is scaled by Anzahl and by either the grazing share or the housing
    ''' share (1 minus the grazing share). A herd fully on pasture therefore adds nothing to the
    ''' housing entries.
    ''' </summary>
    Public Sub Rechnen()

        ' Straw nutrient contents for the bedding forms 3 to 5; a fresh instance per call, so its
        ' default values are the ones used.
        Dim Stroh As New StrohData

        For Each Bestand In BestandsListe
            ' A herd whose Tierart has no BwCode shows an information box and is left out
            ' entirely, for grazing and housing alike.
            If String.IsNullOrWhiteSpace(Bestand.Tierart.BwCode) Then
                MsgBox("Tiergattung" & vbNewLine & vbNewLine & Bestand.Tierart.Name & vbNewLine & vbNewLine & "nicht im Datenbestand enthalten!", MsgBoxStyle.Information)
                Continue For
            End If
            Dim Dung = Bestand.Tierart.DungInfo
            ' Herds without DungInfo are skipped without a message.
            If Dung Is Nothing Then Continue For

            ' Stays 0 when either grazing days or hours are zero, which makes Stallanteil 1.
            ' Example: 180 days at 8 hours gives 1440 / 8760 ≈ 0.164 and a housing share of ≈
            ' 0.836. Days up to 365 and hours up to 24 keep both shares within 0 to 1.
            Dim Weideanteil = 0.0
            'Weidedünger eintragen
            If Bestand.Weidestunden > 0 AndAlso Bestand.Weidetage > 0 Then
                'Das ergibt Stundendurchschnitt 
                Weideanteil = (Bestand.Weidetage * Bestand.Weidestunden) / (JahrTage * 24)
                ' Looked up by Typ and created on first use, so all grazing herds sum into one
                ' entry.
                Dim _WDünger As WDünger = WDListe.FirstOrDefault(Function(G) G.Typ = DungTyp.Weideanfall)
                If _WDünger Is Nothing Then
                    _WDünger = New WDünger With {.Typ = DungTyp.Weideanfall}
                    WDListe.Add(_WDünger)
                End If
                Dim Dungmenge As Double
                ' Picks the first non-zero amount in the order Gülle, Fest_wenig, Fest_mittel,
                ' Fest_viel. This amount also scales storage loss and both N effects below. If all
                ' four are zero, Menge and those three figures get nothing.
                If Dung.MengeGülle <> 0 Then
                    _WDünger.Menge += Dung.MengeGülle * Bestand.Anzahl * Weideanteil
                    Dungmenge = Dung.MengeGülle
                ElseIf Dung.Menge_Fest_wenig <> 0 Then
                    _WDünger.Menge += Dung.Menge_Fest_wenig * Bestand.Anzahl * Weideanteil
                    Dungmenge = Dung.Menge_Fest_wenig
                ElseIf Dung.Menge_Fest_mittel <> 0 Then
                    _WDünger.Menge += Dung.Menge_Fest_mittel * Bestand.Anzahl * Weideanteil
                    Dungmenge = Dung.Menge_Fest_mittel
                ElseIf Dung.Menge_Fest_viel <> 0 Then
                    _WDünger.Menge += Dung.Menge_Fest_viel * Bestand.Anzahl * Weideanteil
                    Dungmenge = Dung.Menge_Fest_viel
                End If
                ' Nutrients are multiplied only by head count and share, not by the chosen amount,
                ' so they are added even when Dungmenge is 0.
                _WDünger.Naus += (Dung.N * Bestand.Anzahl * Weideanteil)
                _WDünger.P += (Dung.P * Bestand.Anzahl * Weideanteil)
                _WDünger.K += (Dung.K * Bestand.Anzahl * Weideanteil)
                _WDünger.Mg += (Dung.Mg * Bestand.Anzahl * Weideanteil)
                ' Grazing uses MistLagerVerlust and the NwirkGülle factors whichever amount was
                ' picked above, and no AusVerlust is recorded for grazing.
                _WDünger.LagerVerlust += Dung.MistLagerVerlust * Bestand.Anzahl * Dungmenge * Weideanteil
                _WDünger.NwirkGrün += Dung.NwirkGülleGrün * Dungmenge * Bestand.Anzahl * Weideanteil
                _WDünger.NwirkAcker += Dung.NwirkGülleAcker * Dungmenge * Bestand.Anzahl * Weideanteil
            End If
            '               Stallanteil ||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||

            Dim Stallanteil = 1 - Weideanteil
            'FremdWasser als Merge berücksicht

            Select Case Bestand.Haltungsform.Id
                ' Liquid-manure housing puts the whole housing share into the Flüssig entry and
                ' nothing into Festmist. Ids outside 1 to 5 match no case, so such herds
                ' contribute only their grazing share.
                Case 1  'Frischgülle "GÜ"
                    Dim _WDünger As WDünger = WDListe.FirstOrDefault(Function(G) G.Typ = DungTyp.Flüssig)
                    If _WDünger Is Nothing Then
                        ' FremdWasser seeds Menge only here and in cases 3 and 4, when no Flüssig
                        ' entry exists yet, so whichever herd creates the entry brings the water
                        ' in.
                        _WDünger = New WDünger With {.Typ = DungTyp.Flüssig, .Menge = FremdWasser, .FremdWasser = FremdWasser}
                        WDListe.Add(_WDünger)
                    End If
                    _WDünger.EnthältGülle = True
                    _WDünger.Menge += Dung.MengeGülle * Bestand.Anzahl * Stallanteil
                    ' TS sums each amount weighted by TSGülle. Because Menge also holds
                    ' FremdWasser, TS / Menge gives a share diluted by that water.
                    _WDünger.TS += Dung.MengeGülle * Dung.TSGülle * Bestand.Anzahl * Stallanteil
                    _WDünger.Naus += (Dung.N * Bestand.Anzahl * Stallanteil) '* 1 komplett pflanzenwirksaam Anrechnung bei Acker oder Nutzung
                    _WDünger.P += (Dung.P * Bestand.Anzahl * Stallanteil)
                    _WDünger.K += (Dung.K * Bestand.Anzahl * Stallanteil)
                    _WDünger.Mg += (Dung.Mg * Bestand.Anzahl * Stallanteil)
                    ' Losses and N effects scale with the Gülle amount, while nutrients scale only
                    ' with head count.
                    _WDünger.LagerVerlust += Dung.GülleLagerVerlust * Bestand.Anzahl * Dung.MengeGülle * Stallanteil
                    _WDünger.AusVerlust += Dung.GülleAusVerlust * Bestand.Anzahl * Dung.MengeGülle * Stallanteil
                    _WDünger.NwirkGrün += Dung.NwirkGülleGrün * Bestand.Anzahl * Dung.MengeGülle * Stallanteil
                    _WDünger.NwirkAcker += Dung.NwirkGülleAcker * Bestand.Anzahl * Dung.MengeGülle * Stallanteil

                ' Solid manure with the Fest_wenig amount; the same Festmist entry is shared with
                ' cases 3 to 5.
                Case 2  'feste Mist  "FE"
                    Dim _WDünger As WDünger = WDListe.FirstOrDefault(Function(F) F.Typ = DungTyp.Festmist)
                    If _WDünger Is Nothing Then
                        _WDünger = New WDünger With {.Typ = DungTyp.Festmist}
                        WDListe.Add(_WDünger)
                    End If
                    _WDünger.Menge += Dung.Menge_Fest_wenig * Bestand.Anzahl * Stallanteil
                    _WDünger.TS += Dung.Menge_Fest_wenig * Dung.TS_Festmist_wenig * Bestand.Anzahl * Stallanteil
                    _WDünger.Naus += (Dung.N * Bestand.Anzahl * Stallanteil) '* 1 komplett pflanzenwirksaam Anrechnung bei Acker oder Nutzung
                    _WDünger.P += (Dung.P * Bestand.Anzahl * Stallanteil)
                    _WDünger.K += (Dung.K * Bestand.Anzahl * Stallanteil)
                    _WDünger.Mg += (Dung.Mg * Bestand.Anzahl * Stallanteil)
                    _WDünger.LagerVerlust += Dung.MistLagerVerlust * Bestand.Anzahl * Dung.Menge_Fest_wenig * Stallanteil
                    _WDünger.AusVerlust += Dung.MistAusVerlust * Bestand.Anzahl * Dung.Menge_Fest_wenig * Stallanteil
                    _WDünger.NwirkGrün += Dung.NwirkGülleGrün * Bestand.Anzahl * Dung.Menge_Fest_wenig * Stallanteil
                    _WDünger.NwirkAcker += Dung.NwirkGülleAcker * Bestand.Anzahl * Dung.Menge_Fest_wenig * Stallanteil

                ' The bedding forms differ in straw factor (3, 7 or 11) and in which Fest amount
                ' tier is used. Forms 3 and 4 also add a Jauche part to the Flüssig entry.
                Case 3 To 5

                    Dim _WDünger As WDünger = WDListe.FirstOrDefault(Function(F) F.Typ = DungTyp.Festmist)
                    If _WDünger Is Nothing Then
                        _WDünger = New WDünger With {.Typ = DungTyp.Festmist}
                        WDListe.Add(_WDünger)
                    End If
                    Select Case Bestand.Haltungsform.Id
                        Case 3  ' Tiefstall "TIE"
                            ' Straw is counted as factor times year days times Stallanteil, and
                            ' each nutrient line multiplies by Stallanteil again. Example:
                            ' Stallanteil 0.8 and 10 animals give WTage = 3 * 365 * 0.8 = 876 and
                            ' straw N = 0.005 * 876 * 0.8 * 10 = 35.04. That amount goes both to
                            ' Naus and to NPflanzlich.
                            Dim WTage = 3 * JahrTage * Stallanteil
                            _WDünger.Naus += Stroh.N * WTage * Stallanteil * Bestand.Anzahl
                            _WDünger.P += Stroh.P * WTage * Stallanteil * Bestand.Anzahl
                            _WDünger.K += Stroh.K * WTage * Stallanteil * Bestand.Anzahl
                            _WDünger.Mg += Stroh.Mg * WTage * Stallanteil * Bestand.Anzahl
                            _WDünger.NPflanzlich += Stroh.N * WTage * Stallanteil * Bestand.Anzahl
                            _WDünger.Menge += Dung.Menge_Fest_wenig * Bestand.Anzahl * Stallanteil
                            _WDünger.TS += Dung.Menge_Fest_wenig * Bestand.Anzahl * Stallanteil * Dung.TS_Festmist_wenig
                            ' N and P are split between solid and liquid: the solid entry takes
                            ' the _wenig share and the Jauche below takes 1 minus it. Example: N =
                            ' 100, Anzahl 10, Stallanteil 0.8 and N_wenig 0.7 give 560 solid and
                            ' 240 liquid.
                            _WDünger.Naus += (Dung.N * Bestand.Anzahl * Stallanteil * Dung.N_wenig)
                            _WDünger.P += (Dung.P * Bestand.Anzahl * Stallanteil * Dung.P_wenig)
                            _WDünger.K += (Dung.K * Bestand.Anzahl * Stallanteil * Dung.K_wenig)
                            _WDünger.Mg += (Dung.Mg * Bestand.Anzahl * Stallanteil * Dung.K_wenig)
                            _WDünger.LagerVerlust += Dung.MistLagerVerlust * Bestand.Anzahl * Dung.Menge_Fest_wenig * Stallanteil
                            _WDünger.AusVerlust += Dung.MistAusVerlust * Bestand.Anzahl * Dung.Menge_Fest_wenig * Stallanteil
                            _WDünger.NwirkGrün += Dung.NwirkGülleGrün * Bestand.Anzahl * Dung.Menge_Fest_wenig * Stallanteil
                            _WDünger.NwirkAcker += Dung.NwirkGülleAcker * Bestand.Anzahl * Dung.Menge_Fest_wenig * Stallanteil


                            Dim _JauchWDünger As WDünger = WDListe.FirstOrDefault(Function(G) G.Typ = DungTyp.Flüssig)
                            If _JauchWDünger Is Nothing Then
                                ' Same seeding as in case 1. EnthältJauche marks that Jauche went
                                ' in, next to EnthältGülle from case 1, so one Flüssig entry can
                                ' carry both.
                                _JauchWDünger = New WDünger With {.Typ = DungTyp.Flüssig, .Menge = FremdWasser, .FremdWasser = FremdWasser}
                                WDListe.Add(_JauchWDünger)
                            End If
                            _JauchWDünger.EnthältJauche = True
                            ' The Jauche amount uses the Menge_Flüssig tier matching the solid
                            ' tier: wenig here, mittel in case 4.
                            _JauchWDünger.Menge += Dung.Menge_Flüssig_wenig * Bestand.Anzahl * Stallanteil
                            _JauchWDünger.TS += Dung.TSJauch * Bestand.Anzahl * Stallanteil * Dung.Menge_Flüssig_wenig
                            _JauchWDünger.Naus += (Dung.N * Bestand.Anzahl * Stallanteil * (1 - Dung.N_wenig)) '* 1 komplett pflanzenwirksaam Anrechnung bei Acker oder Nutzung
                            _JauchWDünger.P += (Dung.P * Bestand.Anzahl * Stallanteil * (1 - Dung.P_wenig))
                            _JauchWDünger.K += (Dung.K * Bestand.Anzahl * Stallanteil * (1 - Dung.K_wenig))
                            _JauchWDünger.Mg += (Dung.Mg * Bestand.Anzahl * Stallanteil * (1 - Dung.K_wenig))
                            _JauchWDünger.LagerVerlust += Dung.MistLagerVerlust * Bestand.Anzahl * Dung.Menge_Flüssig_wenig * Stallanteil
                            _JauchWDünger.AusVerlust += Dung.MistAusVerlust * Bestand.Anzahl * Dung.Menge_Flüssig_wenig * Stallanteil
                            ' N effects for Jauche use a fixed factor of 90 per unit of Jauche
                            ' instead of the DungInfo factors, while losses use the Mist factors.
                            _JauchWDünger.NwirkGrün += 90 * Bestand.Anzahl * Dung.Menge_Flüssig_wenig * Stallanteil
                            _JauchWDünger.NwirkAcker += 90 * Bestand.Anzahl * Dung.Menge_Flüssig_wenig * Stallanteil

                        Case 4  'Tretmist "TRE" 
                            ' Same pattern as case 3, with straw factor 7 and the _mittel amount,
                            ' dry-matter and split shares. With Stallanteil 0.8, WTage is 7 * 365
                            ' * 0.8 = 2044.
                            Dim WTage = 7 * JahrTage * Stallanteil
                            _WDünger.Naus += Stroh.N * WTage * Stallanteil * Bestand.Anzahl
                            _WDünger.P += Stroh.P * WTage * Stallanteil * Bestand.Anzahl
                            _WDünger.K += Stroh.K * WTage * Stallanteil * Bestand.Anzahl
                            _WDünger.Mg += Stroh.Mg * WTage * Stallanteil * Bestand.Anzahl
                            _WDünger.NPflanzlich += Stroh.N * WTage * Stallanteil * Bestand.Anzahl
                            _WDünger.Menge += Dung.Menge_Fest_mittel * Bestand.Anzahl * Stallanteil
                            _WDünger.TS += Dung.Menge_Fest_mittel * Bestand.Anzahl * Stallanteil * Dung.TS_Festmist_mittel
                            _WDünger.Naus += (Dung.N * Bestand.Anzahl * Stallanteil * Dung.N_mittel)
                            _WDünger.P += (Dung.P * Bestand.Anzahl * Stallanteil * Dung.P_mittel)
                            _WDünger.K += (Dung.K * Bestand.Anzahl * Stallanteil * Dung.K_mittel)
                            _WDünger.Mg += (Dung.Mg * Bestand.Anzahl * Stallanteil * Dung.K_mittel)
                            _WDünger.LagerVerlust += Dung.MistLagerVerlust * Bestand.Anzahl * Dung.Menge_Fest_mittel * Stallanteil
                            _WDünger.AusVerlust += Dung.MistAusVerlust * Bestand.Anzahl * Dung.Menge_Fest_mittel * Stallanteil
                            _WDünger.NwirkGrün += Dung.NwirkGülleGrün * Bestand.Anzahl * Dung.Menge_Fest_mittel * Stallanteil
                            _WDünger.NwirkAcker += Dung.NwirkGülleAcker * Bestand.Anzahl * Dung.Menge_Fest_mittel * Stallanteil


                            Dim _JauchWDünger As WDünger = WDListe.FirstOrDefault(Function(G) G.Typ = DungTyp.Flüssig)
                            If _JauchWDünger Is Nothing Then
                                _JauchWDünger = New WDünger With {.Typ = DungTyp.Flüssig, .Menge = FremdWasser, .FremdWasser = FremdWasser}
                                WDListe.Add(_JauchWDünger)
                            End If
                            _JauchWDünger.EnthältJauche = True
                            _JauchWDünger.Menge += Dung.Menge_Flüssig_mittel * Bestand.Anzahl * Stallanteil
                            _JauchWDünger.TS += Dung.TSJauch * Bestand.Anzahl * Stallanteil * Dung.Menge_Flüssig_mittel
                            _JauchWDünger.Naus += (Dung.N * Bestand.Anzahl * Stallanteil * (1 - Dung.N_mittel)) '* 1 komplett pflanzenwirksaam Anrechnung bei Acker oder Nutzung
                            _JauchWDünger.P += (Dung.P * Bestand.Anzahl * Stallanteil * (1 - Dung.P_mittel))
                            _JauchWDünger.K += (Dung.K * Bestand.Anzahl * Stallanteil * (1 - Dung.K_mittel))
                            _JauchWDünger.Mg += (Dung.Mg * Bestand.Anzahl * Stallanteil * (1 - Dung.K_mittel))
                            _JauchWDünger.LagerVerlust += Dung.MistLagerVerlust * Bestand.Anzahl * Dung.Menge_Flüssig_mittel * Stallanteil
                            _JauchWDünger.AusVerlust += Dung.MistAusVerlust * Bestand.Anzahl * Dung.Menge_Flüssig_mittel * Stallanteil
                            _JauchWDünger.NwirkGrün += 90 * Bestand.Anzahl * Dung.Menge_Flüssig_mittel * Stallanteil
                            _JauchWDünger.NwirkAcker += 90 * Bestand.Anzahl * Dung.Menge_Flüssig_mittel * Stallanteil

                        ' Uses the _viel tier and adds no Jauche, so all nutrients stay in the
                        ' Festmist entry and this case creates no Flüssig entry.
                        Case 5  'Anbindehaltug 'ANB'
                            ' Straw factor 11: with Stallanteil 0.8, WTage is 11 * 365 * 0.8 =
                            ' 3212, giving straw N of 0.005 * 3212 * 0.8 ≈ 12.85 per animal.
                            Dim WTage = 11 * JahrTage * Stallanteil
                            _WDünger.Naus += Stroh.N * WTage * Stallanteil * Bestand.Anzahl
                            _WDünger.P += Stroh.P * WTage * Stallanteil * Bestand.Anzahl
                            _WDünger.K += Stroh.K * WTage * Stallanteil * Bestand.Anzahl
                            _WDünger.Mg += Stroh.Mg * WTage * Stallanteil * Bestand.Anzahl
                            _WDünger.NPflanzlich += Stroh.N * WTage * Stallanteil * Bestand.Anzahl
                            _WDünger.Menge += Dung.Menge_Fest_viel * Bestand.Anzahl * Stallanteil
                            _WDünger.TS += Dung.TS_Festmist_viel * Bestand.Anzahl * Stallanteil * Dung.Menge_Fest_viel
                            _WDünger.Naus += (Dung.N * Bestand.Anzahl * Stallanteil) ' Menge bereits berücksichtigt
                            _WDünger.P += (Dung.P * Bestand.Anzahl * Stallanteil)
                            _WDünger.K += (Dung.K * Bestand.Anzahl * Stallanteil)
                            _WDünger.Mg += (Dung.Mg * Bestand.Anzahl * Stallanteil)
                            _WDünger.LagerVerlust += Dung.MistLagerVerlust * Bestand.Anzahl * Dung.Menge_Fest_viel * Stallanteil
                            _WDünger.AusVerlust += Dung.MistAusVerlust * Bestand.Anzahl * Dung.Menge_Fest_viel * Stallanteil
                            _WDünger.NwirkGrün += Dung.NwirkGülleGrün * Bestand.Anzahl * Dung.Menge_Fest_viel * Stallanteil
                            _WDünger.NwirkAcker += Dung.NwirkGülleAcker * Bestand.Anzahl * Dung.Menge_Fest_viel * Stallanteil
                    End Select
            End Select

        Next
    End Sub
    ''' <summary>
    ''' Fixed straw nutrient contents per straw unit. Rechnen multiplies them by straw days, housing
    ''' share and head count.
    ''' </summary>
    Public Class StrohData
        Public Property N As Double = 0.005
        Public Property P As Double = 0.003
        Public Property K As Double = 0.017
        Public Property Mg As Double = 0.002
    End Class
End Class
End Namespace
