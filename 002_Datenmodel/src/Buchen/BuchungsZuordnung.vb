' Models one assignment of a Sammelbuchung to a Schlag, optionally narrowed to a Satz or to a
' partial area, and derives per-assignment figures from that booking. Einsatzflaeche supplies the
' area that scales the rest: RealDauer's proportional time share, the copper total in Kupfer and,
' together with Faktor, the quantities in DetailListe. AuflagenErmitteln combines the Schlag's
' site data, with the Satz values taking precedence where a Satz is set, with the booking date to
' mark which of the Sammelbuchung's Auflagen apply here. Sammelbuchung and Schlag must be set
' before most derived properties are read, because only RealDauer guards against a missing
' Sammelbuchung.
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.GrundDaten.Saetze
Imports Datenmodel.GrundDaten.Schlaege
Imports Datenmodel.Stammdaten.PSAuflagen
Imports Datenmodel.Stammdaten.Bodenarten

Namespace Buchen
    Public Class BuchungsZuordnung
        Inherits DatenElemetMaster

        Public Property Schlag As Schlag
        Public Property Satz As Satz
        Public Property Teilflaeche As Double

        ''' <summary>
        ''' A Teilflaeche of 0 means no partial area was entered, so the Satz area is used, or the
        ''' Schlag area when no Satz is set. Example: Teilflaeche 0, no Satz and Schlag.Flaeche 4.5
        ''' give 4.5, while Teilflaeche 1.2 gives 1.2 whatever the others hold.
        ''' </summary>
        Public ReadOnly Property Einsatzflaeche As Double
            Get
                Return If(Me.Teilflaeche = 0, If(Me.Satz Is Nothing, Me.Schlag.Flaeche, Me.Satz.Flaeche), Me.Teilflaeche)
            End Get
        End Property

        Public Property Datum As Date

        Public Property Dauer As Double
        ''' <summary>
        ''' Without a TrackingSequenz, or without a Sammelbuchung at all, the stored Dauer is
        ''' returned unchanged. Otherwise the ZeitZuteilung mode decides how the booking's time is
        ''' spread over its assignments. Any exception during the calculation also falls back to
        ''' Dauer.
        ''' </summary>
        Public ReadOnly Property RealDauer As Double
            Get
                Try
                    If Not Me.Sammelbuchung?.TrackingSequenz Is Nothing Then
                        If Me.Sammelbuchung.TrackingSequenz.ZeitZuteilung = ZeitZuteilungAutodokumentation.ZeitAufSchlag Then
                            Return Me.Dauer
                        ElseIf Me.Sammelbuchung.TrackingSequenz.ZeitZuteilung = ZeitZuteilungAutodokumentation.GesamtzeitGleichgezogen Then
                            ' GesamtzeitGleichgezogen returns Dauer per unit of the sequence's
                            ' BuchungsFlaeche, not a time for this assignment's own area.
                            Return Me.Dauer / Me.Sammelbuchung.TrackingSequenz.BuchungsFlaeche
                        ElseIf Me.Sammelbuchung.TrackingSequenz.ZeitZuteilung = ZeitZuteilungAutodokumentation.GesamtzeitAnteilig Then
                            ' GesamtzeitAnteilig takes the time not spent on fields (GesamtDauer
                            ' minus SchlagNettoZeit) and shares it in proportion to area. Example:
                            ' GesamtDauer 3, SchlagNettoZeit 2, BuchungsFlaeche 10, Einsatzflaeche
                            ' 4 and Dauer 0.8 give 0.8 + 1 / 10 * 4 = 1.2.
                            Dim gesamtzeit = Me.Sammelbuchung.GesamtDauer - Me.Sammelbuchung.TrackingSequenz.SchlagNettoZeit
                            Return Me.Dauer + gesamtzeit / Me.Sammelbuchung.TrackingSequenz.BuchungsFlaeche * Me.Einsatzflaeche
                        ElseIf Me.Sammelbuchung.TrackingSequenz.ZeitZuteilung = ZeitZuteilungAutodokumentation.GesamtzeitGleichteilig Then
                            Dim gesamtzeit = Me.Sammelbuchung.GesamtDauer - Me.Sammelbuchung.TrackingSequenz.SchlagNettoZeit
                            ' GesamtzeitGleichteilig splits the same remaining time equally among
                            ' the assignments whose Anzeigen is True. Example: a remainder of 1.5
                            ' over 3 shown assignments adds 0.5. If none is shown, the whole
                            ' remainder is added.
                            Dim anzahl = Me.Sammelbuchung.Zuordnungen.Where(Function(Z) Z.Anzeigen = True).Count
                            If anzahl > 0 Then
                                Return Me.Dauer + gesamtzeit / anzahl
                            Else
                                Return Me.Dauer + gesamtzeit
                            End If
                        Else
                            ' Any other ZeitZuteilung value returns the sequence's ManuelleZeit
                            ' divided by BuchungsFlaeche and ignores this assignment's Dauer.
                            Return Me.Sammelbuchung.TrackingSequenz.ManuelleZeit / Me.Sammelbuchung.TrackingSequenz.BuchungsFlaeche
                        End If
                    Else
                        Return Me.Dauer
                    End If
                Catch ex As Exception
                    Return Me.Dauer
                End Try
            End Get
        End Property


        Public Property Wasserfuehrend As Boolean

        ''' <summary>
        ''' Defaults to 1 and scales each detail Menge in Kupfer and DetailListe.
        ''' </summary>
        Public Property Faktor As Double = 1

        Public Property TskUUID As Guid?
        Public Property TSK As String
        Public Property Gruppe As Integer?
        Public Property Sammelbuchung As Sammelbuchung
        Public Property Reihung As Integer
        Public Property Status As Integer

        Public Property GeoDaten
        ''' <summary>
        ''' Sums copper over the displayed details whose Mittel is a PsMittel, as CuGehalt times
        ''' Faktor times Menge times Einsatzflaeche. Example: CuGehalt 0.5, Faktor 1, Menge 2 and
        ''' Einsatzflaeche 3 contribute 3.0. Hidden details and other Mittel types add nothing.
        ''' </summary>
        Public ReadOnly Property Kupfer As Double
            Get
                Dim cu As Double = 0
                For Each D As BuchungsDetailElementMaster In Me.Sammelbuchung.Details
                    Dim pm As PsMittel = TryCast(D.Mittel, PsMittel)
                    If Not pm Is Nothing Then
                        If D.Anzeigen Then cu += pm.CuGehalt * Me.Faktor * D.Menge * Me.Einsatzflaeche
                    End If
                Next
                Return cu
            End Get
        End Property

        ''' <summary>
        ''' Each read runs AuflagenErmitteln again, so Relevanz and Grund are re-evaluated for the
        ''' current Datum and site data. The result is Nothing when the Sammelbuchung has no
        ''' Auflagen.
        ''' </summary>
        Public ReadOnly Property Auflagen As ObjectModel.ObservableCollection(Of Sammelbuchung.AuflagenDetail)
            Get
                Return Me.AuflagenErmitteln
            End Get
        End Property

        ''' <summary>
        ''' Builds a new collection on every read with one entry per Sammelbuchung detail. Unlike
        ''' Kupfer, hidden details are included, and each Menge is multiplied by Faktor.
        ''' </summary>
        Public ReadOnly Property DetailListe As ObjectModel.ObservableCollection(Of DetailVisualisierung)
            Get
                Dim VM As New ObjectModel.ObservableCollection(Of DetailVisualisierung)
                For Each D As BuchungsDetailElementMaster In Me.Sammelbuchung.Details
                    VM.Add(New DetailVisualisierung() With {.Mittel = D.Mittel, .Menge = D.Menge * Me.Faktor, .Bereich = D.Bereich})
                Next
                Return VM
            End Get
        End Property


        ''' <summary>
        ''' Gives the booking date's position on a timeline scaled by Systemvaribalen.FeldBreite. A
        ''' date in the Schlag's Erntejahr is shifted right by 183 days, and a date in any other
        ''' year is shifted left by 182 days, or 183 in a leap year. Example: 10 January of the
        ''' Erntejahr gives 193 * FeldBreite, and 1 October of a non-leap other year gives (274 -
        ''' 182) = 92 * FeldBreite.
        ''' </summary>
        Public ReadOnly Property TagesPos As Integer
            Get
                If Me.Schlag.Erntejahr = Me.Datum.Year Then
                    ' Das Jahr beginnt am 1.1. die ersten 183 Tage zwischen Julian Date 0 bis 182 sind im vorgangenen Jahr 
                    Return (Me.Datum.DayOfYear + 183) * Systemvaribalen.FeldBreite
                Else
                    Return (Me.Datum.DayOfYear - If(Date.IsLeapYear(Me.Datum.Year), 183, 182)) * Systemvaribalen.FeldBreite
                End If
            End Get
        End Property

        Public Sub New(P As DatenMaster)
            ' Keeps the owning DatenMaster in the inherited parent member.
            Me.parent = P
        End Sub

        Public Property ZuZwischenfrucht As Boolean


        ''' <summary>
        ''' Returns Nothing only when the booking's Auflagen and the passed list are both Nothing. A
        ''' supplied list is evaluated in place of the booking's Auflagen, and every entry in it
        ''' gets Relevanz and Grund recalculated.
        ''' </summary>
        Public Function AuflagenErmitteln(Optional AuflagenListe As ObjectModel.ObservableCollection(Of Sammelbuchung.AuflagenDetail) = Nothing) As ObjectModel.ObservableCollection(Of Sammelbuchung.AuflagenDetail)
            If Me.Sammelbuchung.Auflagen() Is Nothing AndAlso AuflagenListe Is Nothing Then
                Return Nothing
            Else
                Dim IL As New ObjectModel.ObservableCollection(Of Sammelbuchung.AuflagenDetail)
                ' Bodenart and WSGZone always come from the Schlag. Wasserfuehrung, HangNeigung,
                ' SaumStruktur and Drainage are replaced by the Satz values when a Satz is set.
                Dim N As New StandortInfo With {.Bodenart = Me.Schlag.Bodenart,
                                                .Wasserfuehrung = Me.Schlag.Wasserfuehrung,
                                                .HangNeigung = Me.Schlag.Hangneigung,
                                                .SaumStruktur = Me.Schlag.Saumstruktur,
                                                .WSGZone = Me.Schlag.WSGZone,
                                                .Drainage = Me.Schlag.Drainage}
                If Not Me.Satz Is Nothing Then
                    N.Wasserfuehrung = Me.Satz.Wasserfuehrung
                    N.HangNeigung = Me.Satz.Hangneigung
                    N.SaumStruktur = Me.Satz.Saumstruktur
                    N.Drainage = Me.Satz.Drainage
                End If

                If AuflagenListe Is Nothing Then
                    ' Without a supplied list, the values of Sammelbuchung.Auflagen() are
                    ' collected in their enumeration order.
                    AuflagenListe = New ObjectModel.ObservableCollection(Of Sammelbuchung.AuflagenDetail)
                    For Each AI As Sammelbuchung.AuflagenDetail In Me.Sammelbuchung.Auflagen().Values
                        AuflagenListe.Add(AI)
                    Next
                End If

                For Each KA As Sammelbuchung.AuflagenDetail In AuflagenListe
                    ' Every entry is returned in the input order, whether or not it turns out
                    ' relevant. Relevanz and Grund are cleared first, so no value from an
                    ' earlier call remains.
                    KA.Relevanz = 0
                    KA.Grund = Nothing
                    IL.Add(KA)
                    ' Relevanz levels set below: 1 for zone, timing, drainage and soil conditions,
                    ' 2 for water proximity and slope, 3 for margin structures, and 10 for
                    ' unmatched Ids starting with SF. A Relevanz of 0 means the condition was not
                    ' found to apply.
                    Select Case KA.Auflage.Id
                        Case "NG238", "NG239"
                            ' NG238 and NG239 are not flagged in WSGZone 0 or 4. NG300 and NG301
                            ' below flag any nonzero zone, so zone 4 flags only those two.
                            If N.WSGZone <> 0 And N.WSGZone <> 4 Then
                                KA.Relevanz = 1
                                KA.Grund = "Anwendung im Zuflussbereich"
                            End If
                        Case "NG300", "NG301"
                            If N.WSGZone <> 0 Then
                                KA.Relevanz = 1
                                KA.Grund = "Schlag liegt im Wasserschutzgebiet"
                            End If

                        Case "NG312"
                            ' Flags dates before 15 May or after July, so 15 May through 31 July
                            ' stays unflagged. NG313 flags only dates before 15 May.
                            If Me.Datum.Month < 5 Or Me.Datum.Month > 7 Or (Me.Datum.Month = 5 And Me.Datum.Day < 15) Then
                                KA.Relevanz = 1
                                KA.Grund = "Anwendungszeitpunkt"
                            End If

                        Case "NG313"
                            If Me.Datum.Month < 5 Or (Me.Datum.Month = 5 And Me.Datum.Day < 15) Then
                                KA.Relevanz = 1
                                KA.Grund = "Anwendungszeitpunkt"
                            End If

                        Case "NG314"
                            ' Flags September through February, so March to August is clear.
                            If Me.Datum.Month > 8 Or Me.Datum.Month < 3 Then
                                KA.Relevanz = 1
                                KA.Grund = "Anwendungszeitpunkt"
                            End If

                        Case "NG315"
                            If Me.Datum.Month < 4 Or (Me.Datum.Month = 4 And Me.Datum.Day < 15) Then
                                KA.Relevanz = 1
                                KA.Grund = "Anwendungszeitpunkt"
                            End If

                        Case "NG316"
                            ' Flags 16 September onward. 15 September itself is not flagged.
                            If Me.Datum.Month > 9 Or (Me.Datum.Month = 9 And Me.Datum.Day > 15) Then
                                KA.Relevanz = 1
                                KA.Grund = "Anwendungszeitpunkt"
                            End If

                        Case "NG403", "NW800"
                            If N.Drainage Then
                                ' Only drained areas are checked. There, November through 15 March
                                ' is flagged, leaving 16 March to 31 October clear.
                                If Me.Datum.Month > 10 Or Me.Datum.Month < 3 Or (Me.Datum.Month = 3 And Me.Datum.Day < 16) Then
                                    KA.Relevanz = 1
                                    KA.Grund = "Anwendungszeitpunkt + Fläche ist drainiert"
                                End If
                            End If

                        Case "NG405"
                            If N.Drainage Then
                                KA.Relevanz = 1
                                KA.Grund = "Fläche ist drainiert"
                            End If

                        Case "NG407"
                            ' Soil checks skip blank or whitespace Bodenart Ids. NG407 matches
                            ' only "S", NG410 matches "T" or "lT", and NG415 matches "S" or "lS".
                            If Not String.IsNullOrWhiteSpace(N.Bodenart.Id) Then
                                Select Case N.Bodenart.Id
                                    Case "S"
                                        KA.Relevanz = 1
                                        KA.Grund = "Bodenart"
                                    Case Else
                                End Select
                            End If

                        Case "NG408"
                            If N.Drainage Then
                                ' On drained areas, any month outside March to May is flagged.
                                If Me.Datum.Month < 3 Or Me.Datum.Month > 5 Then
                                    KA.Relevanz = 1
                                    KA.Grund = "Anwendungszeitpunkt + Fläche ist drainiert"
                                End If
                            End If

                        Case "NG410"
                            If Not String.IsNullOrWhiteSpace(N.Bodenart.Id) Then
                                Select Case N.Bodenart.Id
                                    Case "T", "lT"
                                        KA.Relevanz = 1
                                        KA.Grund = "Bodenart"
                                    Case Else
                                End Select
                            End If
                        Case "NG412"
                        Case "NG415"
                            If Not String.IsNullOrWhiteSpace(N.Bodenart.Id) Then
                                Select Case N.Bodenart.Id
                                    Case "S", "lS"
                                        KA.Relevanz = 1
                                        KA.Grund = "Bodenart"
                                    Case Else
                                End Select
                            End If

                        Case "NT100", "NT1001", "NT101", "NT1010", "NT102", "NT103", "NT104",
                                "NT105", "NT106", "NT107", "NT108", "NT109", "NT110", "NT111", "NT112",
                            "NT113", "NT114", "NT133", "NT139"
                            ' SaumStruktur is an Integer used as a flag, so any nonzero value
                            ' counts as present.
                            If N.SaumStruktur Then
                                KA.Relevanz = 3
                                KA.Grund = "Saumstrukturen vorhanden" & vbCrLf &
                              "Spritzabstand und Verlustminderung berücksichtigen"
                            End If
                        Case "NW600", "NW601", "NW602", "NW603", "NW604", "NW605", "NW605-1", "NW606",
                            "NW607", "NW607-1", "NW608", "NW608-1", "NW609", "NW609-1", "NW610", "NW611",
                            "NW612", "NW613", "NW650", "NW642", "NW642-1", "NW704", "NW702"
                            ' A Wasserfuehrung Id above 10 marks water proximity. A missing
                            ' Wasserfuehrung leaves the entry at Relevanz 0.
                            If Not N.Wasserfuehrung Is Nothing AndAlso N.Wasserfuehrung.Id > 10 Then
                                KA.Relevanz = 2
                                KA.Grund = "Gewässernähe" & vbCrLf &
                                  "Spritzabstand und Verlustminderung berücksichtigen"
                            End If
                        Case "NW700", "NW701", "NW705", "NW706"
                            If Not N.HangNeigung Is Nothing Then
                                ' Requires a slope Id of at least 2 on top of the water-proximity
                                ' test. NW703 below requires at least 4.
                                If N.HangNeigung.Id >= 2 AndAlso Not N.Wasserfuehrung Is Nothing AndAlso N.Wasserfuehrung.Id > 10 Then
                                    KA.Relevanz = 2
                                    KA.Grund = "Hängiges Gelände in Gewässernähe" & vbCrLf &
                                    "Spritzabstand und Verlustminderung berücksichtigen"
                                End If
                            End If

                        Case "NW703"
                            If Not N.HangNeigung Is Nothing Then
                                If N.HangNeigung.Id >= 4 AndAlso Not N.Wasserfuehrung Is Nothing AndAlso N.Wasserfuehrung.Id > 10 Then
                                    KA.Relevanz = 2
                                    KA.Grund = "Hängiges Gelände in Gewässernähe" & vbCrLf &
                              "Spritzabstand und Verlustminderung berücksichtigen"
                                End If
                            End If

                        Case Else
                            ' Unlisted Ids stay at 0 unless they start with SF, which sets 10
                            ' without any site or date check.
                            If KA.Auflage.Id.StartsWith("SF") Then KA.Relevanz = 10
                    End Select
                Next
                Return IL
            End If
        End Function

        ''' <summary>
        ''' Holds the site values combined from Schlag and Satz for a single AuflagenErmitteln call.
        ''' </summary>
        Private Class StandortInfo

            Public HangNeigung As Stammdaten.StammdatenMaster.StammdatenElement
            Public Wasserfuehrung As Stammdaten.StammdatenMaster.StammdatenElement
            Public Bodenart As Bodenart
            Public SaumStruktur As Integer
            Public WSGZone As Integer
            Public Drainage As Boolean

        End Class

    End Class
End Namespace
