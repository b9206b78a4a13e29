' Counts a field's booking assignments by booking area and status, and reports the date of its
' first harvest booking and of its latest activity. BuchungsZahlen builds a BuchungsAnzahlen
' object on first read and keeps it in _Zahlen. It fills that object in four grouped passes over
' BuchungsZuordnungen.DataCollection: booked, order, planning, and status above 2. It then adds a
' count of entries that have tracking. ErnteBeginn and LetzteAktivitaet query
' BuchungsZuordnungen.Values again on every call and cache nothing.
Imports Datenmodel.Buchen
Imports Datenmodel.GlobalTools

Namespace GrundDaten
    Partial Public Class Schlaege
        Inherits DatenMaster

        Partial Public Class Schlag
            Inherits SchlagSatzMaster

            ''' <summary>
            ''' Returns the cached counts whenever _Zahlen is already set, so later booking changes
            ''' appear only after the setter has replaced or cleared the cached object.
            ''' </summary>
            Public Property BuchungsZahlen As BuchungsAnzahlen
                Get
                    ' Passing Nothing to the setter makes the next read rebuild every count from
                    ' scratch.
                    If _Zahlen Is Nothing Then
                        _Zahlen = New BuchungsAnzahlen
                        ' The booked pass keeps only visible assignments whose Sammelbuchung is
                        ' also visible, has status Gebucht, and belongs to this field by Id.
                        ' AndAlso stops at the first condition that fails.
                        Dim Erledigt = From B In BuchungsZuordnungen.DataCollection Where B.Anzeigen AndAlso B.Sammelbuchung.Anzeigen AndAlso B.Sammelbuchung.Status = BuchungsStatus.Gebucht AndAlso B.Schlag.Id = Me.Id
                        ' Groups the booked assignments by their Sammelbuchung area, and ANZ holds
                        ' the size of each group. For example, three booked harvest assignments
                        ' and one pasture assignment give ER.Real = 3 and WE.Real = 1.
                        Dim Reihung = From B In Erledigt Group By Bereich = B.Sammelbuchung.Bereich Into BER = Group, ANZ = Count()
                        For Each Element In Reihung
                            ' Any area without a Case here is skipped. Areas with no booked
                            ' entries keep whatever value a new BuchungsAnzahlen starts with.
                            Select Case Element.Bereich
                                Case BuchungsBereich.Wassergabe
                                    _Zahlen.WA.Real = Element.ANZ
                                Case BuchungsBereich.Mechanisch
                                    _Zahlen.MM.Real = Element.ANZ
                                Case BuchungsBereich.Bestellung
                                    _Zahlen.BE.Real = Element.ANZ
                                Case BuchungsBereich.Ernte
                                    _Zahlen.ER.Real = Element.ANZ
                                Case BuchungsBereich.Pflanzenschutz
                                    _Zahlen.PS.Real = Element.ANZ
                                Case BuchungsBereich.Mineraldüngung
                                    _Zahlen.MD.Real = Element.ANZ
                                Case BuchungsBereich.Weide
                                    _Zahlen.WE.Real = Element.ANZ
                                Case BuchungsBereich.Wirtschaftsdünger
                                    _Zahlen.WD.Real = Element.ANZ
                                Case BuchungsBereich.Kontrolle
                                    _Zahlen.KO.Real = Element.ANZ
                                Case BuchungsBereich.ArtenReichtum
                                    _Zahlen.AG.Real = Element.ANZ
                                Case BuchungsBereich.Beratung
                                    _Zahlen.BR.Real = Element.ANZ
                                Case BuchungsBereich.NminWert
                                    _Zahlen.Nmin.Real = Element.ANZ
                                Case BuchungsBereich.SonstigeKosten
                                    _Zahlen.SO.Real = Element.ANZ
                            End Select
                        Next
                        ' The order pass filters only on visibility of the assignment and status
                        ' Auftrag. The Select below has no SonstigeKosten case, so that area's
                        ' Auftrag slot is never written.
                        Dim Auftrag = From B In BuchungsZuordnungen.DataCollection Where B.Anzeigen And B.Sammelbuchung.Status = BuchungsStatus.Auftrag
                        ' Reihung can be reused because this query yields the same anonymous shape
                        ' of Bereich, BER and ANZ as the first one.
                        Reihung = From B In Auftrag Group By Bereich = B.Sammelbuchung.Bereich Into BER = Group, ANZ = Count()
                        For Each Element In Reihung
                            Select Case Element.Bereich
                                Case BuchungsBereich.Wassergabe
                                    _Zahlen.WA.Auftrag = Element.ANZ
                                Case BuchungsBereich.Mechanisch
                                    _Zahlen.MM.Auftrag = Element.ANZ
                                Case BuchungsBereich.Bestellung
                                    _Zahlen.BE.Auftrag = Element.ANZ
                                Case BuchungsBereich.Ernte
                                    _Zahlen.ER.Auftrag = Element.ANZ
                                Case BuchungsBereich.Pflanzenschutz
                                    _Zahlen.PS.Auftrag = Element.ANZ
                                Case BuchungsBereich.Mineraldüngung
                                    _Zahlen.MD.Auftrag = Element.ANZ
                                Case BuchungsBereich.Weide
                                    _Zahlen.WE.Auftrag = Element.ANZ
                                Case BuchungsBereich.Wirtschaftsdünger
                                    _Zahlen.WD.Auftrag = Element.ANZ
                                Case BuchungsBereich.Kontrolle
                                    _Zahlen.KO.Auftrag = Element.ANZ
                                Case BuchungsBereich.ArtenReichtum
                                    _Zahlen.AG.Auftrag = Element.ANZ
                                Case BuchungsBereich.Beratung
                                    _Zahlen.BR.Auftrag = Element.ANZ
                                Case BuchungsBereich.NminWert
                                    _Zahlen.Nmin.Auftrag = Element.ANZ
                            End Select
                        Next
                        ' The planning pass writes counts only for plant protection, mineral
                        ' fertilising and farm manure. Every other area in planning status is
                        ' ignored.
                        Dim Planung = From B In BuchungsZuordnungen.DataCollection Where B.Anzeigen And B.Sammelbuchung.Status = BuchungsStatus.Planung
                        Reihung = From B In Planung Group By Bereich = B.Sammelbuchung.Bereich Into BER = Group, ANZ = Count()
                        For Each Element In Reihung
                            Select Case Element.Bereich
                                Case BuchungsBereich.Pflanzenschutz
                                    _Zahlen.PS.Planung = Element.ANZ
                                Case BuchungsBereich.Mineraldüngung
                                    _Zahlen.MD.Planung = Element.ANZ
                                Case BuchungsBereich.Wirtschaftsdünger
                                    _Zahlen.WD.Planung = Element.ANZ
                            End Select
                        Next

                        ' Compares the status as a number. Every status value above 2 counts
                        ' toward Autodok.
                        Dim Abgeschlossen = From B In BuchungsZuordnungen.DataCollection Where B.Anzeigen And B.Sammelbuchung.Status > 2
                        Reihung = From B In Abgeschlossen Group By Bereich = B.Sammelbuchung.Bereich Into BER = Group, ANZ = Count()
                        ' Autodok is set for nine areas. ArtenReichtum, Beratung, NminWert and
                        ' SonstigeKosten have no case here.
                        For Each Element In Reihung
                            Select Case Element.Bereich
                                Case BuchungsBereich.Wassergabe
                                    _Zahlen.WA.Autodok = Element.ANZ
                                Case BuchungsBereich.Mechanisch
                                    _Zahlen.MM.Autodok = Element.ANZ
                                Case BuchungsBereich.Bestellung
                                    _Zahlen.BE.Autodok = Element.ANZ
                                Case BuchungsBereich.Ernte
                                    _Zahlen.ER.Autodok = Element.ANZ
                                Case BuchungsBereich.Pflanzenschutz
                                    _Zahlen.PS.Autodok = Element.ANZ
                                Case BuchungsBereich.Mineraldüngung
                                    _Zahlen.MD.Autodok = Element.ANZ
                                Case BuchungsBereich.Weide
                                    _Zahlen.WE.Autodok = Element.ANZ
                                Case BuchungsBereich.Wirtschaftsdünger
                                    _Zahlen.WD.Autodok = Element.ANZ
                                Case BuchungsBereich.Kontrolle
                                    _Zahlen.KO.Autodok = Element.ANZ
                            End Select
                        Next

                        ' Counts across all areas together, not per area. It adds the condition
                        ' that the Sammelbuchung has a TrackingSequenz.
                        Dim ADok = (From B In BuchungsZuordnungen.DataCollection Where B.Sammelbuchung.Anzeigen AndAlso B.Anzeigen AndAlso B.Sammelbuchung.Status > 2 AndAlso B.Sammelbuchung.TrackingSequenz IsNot Nothing).Count
                        ' ADok.Real is written only when at least one such entry exists, so with
                        ' none it keeps its starting value.
                        If ADok > 0 Then _Zahlen.ADok.Real = ADok
                    End If
                    Return _Zahlen
                End Get
                Set(value As BuchungsAnzahlen)
                    ' Stores the given object as it is, without recounting. The change
                    ' notification lets bound views pick up the new counts.
                    _Zahlen = value
                    OnPropertyChanged("BuchungsZahlen")
                End Set
            End Property

            ''' <summary>
            ''' Gives the earliest Datum among visible harvest assignments, or Nothing when there
            ''' are none.
            ''' </summary>
            Public ReadOnly Property ErnteBeginn As Date?
                Get
                    Dim Erntebuchungen = From B In BuchungsZuordnungen.Values Where B.Anzeigen AndAlso B.Sammelbuchung.Bereich = BuchungsBereich.Ernte
                    ' Checking for an empty set first means Min is never called on an empty
                    ' sequence. The query runs twice, once for the count and once for the minimum.
                    If Erntebuchungen.Count = 0 Then Return Nothing
                    Return (From B In BuchungsZuordnungen.Values Where B.Anzeigen AndAlso B.Sammelbuchung.Bereich = BuchungsBereich.Ernte).Min(Function(B) B.Datum)
                End Get
            End Property

            ''' <summary>
            ''' Gives the latest Datum among all visible assignments of any area, or Nothing when
            ''' the field has none.
            ''' </summary>
            Public ReadOnly Property LetzteAktivitaet As Date?
                Get
                    Dim Letzte = (From B In BuchungsZuordnungen.Values Where B.Anzeigen)
                    ' Like ErnteBeginn, it checks for an empty set before calling Max. For
                    ' example, visible entries dated in March and June give the June date.
                    If Letzte.Count = 0 Then Return Nothing
                    Return (From B In BuchungsZuordnungen.Values Where B.Anzeigen).Max(Function(B) B.Datum)
                End Get
            End Property

        End Class

    End Class

End Namespace
