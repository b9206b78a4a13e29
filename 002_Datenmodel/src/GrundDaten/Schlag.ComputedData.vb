' Derives dates, quantities, varieties and yields for one field from its booking assignments in
' BuchungsZuordnungen, filtering each query by the Anzeigen flag, the booking area (Bereich) and
' sometimes the booking status. Every value is recomputed from that shared collection on each
' read, and nothing is cached. It also splits the stored area into hectares down to whole ares
' plus a square-metre remainder. Only N230 and the fertiliser-demand collection hold their own
' state.
Imports System.Collections.ObjectModel
Imports Datenmodel.Buchen

Namespace GrundDaten
    Partial Class Schlaege
        Inherits DatenMaster

        Partial Public Class Schlag
            Inherits SchlagSatzMaster

            ''' <summary>
            ''' Backing field for N230, hidden from the debugger view and read or written only
            ''' through that property.
            ''' </summary>
            <DebuggerBrowsable(DebuggerBrowsableState.Never)>
            Private _N230 As Boolean

#Region "Computed Data"


#Region "Bestellung"
            Public ReadOnly Property BestellBeginn As DateTime?
                Get
                    ' Walks displayed sowing bookings ordered by the Sammelbuchung's FirstDate,
                    ' but returns the assignment's own Datum. The first booking with at least one
                    ' non-catch-crop BeDetail wins, so a booking holding only catch crops is
                    ' skipped.
                    For Each be In (From B In BuchungsZuordnungen.Values Where B.Anzeigen AndAlso B.Sammelbuchung.Bereich = BuchungsBereich.Bestellung Order By B.Sammelbuchung.FirstDate)
                        For Each det In be.Sammelbuchung.Details
                            ' Details of other detail types give Nothing here and are ignored.
                            Dim de = TryCast(det, BeDetail)
                            If de IsNot Nothing Then
                                If Not de.IstZwischenfrucht Then Return be.Datum
                            End If
                        Next
                    Next
                    ' Reached when there is no displayed sowing booking or every one holds only
                    ' catch crops.
                    Return Nothing
                End Get
            End Property
#End Region

#Region "mechanische Bearbeitung"
            ''' <summary>
            ''' Liefert das Datum der ersten Bodenbearbeitung, d.h. die erste Bodenbearbeitung wird ermittlet 
            ''' </summary>
            Public ReadOnly Property ErsteBodenbearbeitung As DateTime?
                Get
                    ' Min runs only after this count shows at least one displayed mechanical
                    ' booking, so it never sees an empty sequence. The filter is evaluated twice.
                    If (From MB In BuchungsZuordnungen.Values Where MB.Anzeigen AndAlso MB.Sammelbuchung.Bereich = BuchungsBereich.Mechanisch).Count = 0 Then
                        Return Nothing
                    Else
                        Return (From PB In BuchungsZuordnungen.Values Where PB.Anzeigen AndAlso PB.Sammelbuchung.Bereich = BuchungsBereich.Mechanisch Select PB.Datum).Min
                    End If
                End Get
            End Property
#End Region
#Region "Wassergaben "
            ''' <summary>
            ''' Liefert das Datum der letzten Bewässerung wenn vorhanden 
            ''' </summary>
            Public ReadOnly Property BewaesserungLetzmals As DateTime?
                Get
                    ' Returns Nothing unless at least one displayed irrigation booking has status
                    ' Erfasst; the date below is then taken over those bookings only.
                    If (From W In BuchungsZuordnungen.Values Where W.Anzeigen AndAlso W.Sammelbuchung.Status = BuchungsStatus.Gebucht AndAlso W.Sammelbuchung.Bereich = BuchungsBereich.Wassergabe).Count = 0 Then Return Nothing
                    ' The latest Datum among displayed irrigation bookings with status Gebucht.
                    Return (From W In BuchungsZuordnungen.Values Where W.Anzeigen AndAlso W.Sammelbuchung.Status = BuchungsStatus.Gebucht AndAlso W.Sammelbuchung.Bereich = BuchungsBereich.Wassergabe Select W.Datum).Max
                End Get
            End Property

            Public ReadOnly Property BewaseerungLetzteMenge As Double?
                Get
                    If (From W In BuchungsZuordnungen.Values Where W.Anzeigen AndAlso W.Sammelbuchung.Status = BuchungsStatus.Gebucht AndAlso W.Sammelbuchung.Bereich = BuchungsBereich.Wassergabe).Count = 0 Then Return Nothing
                    ' Takes the newest recorded irrigation booking by Datum and reports only the
                    ' quantity of its first detail. Returns Nothing if that booking has no details.
                    Dim schl = (From W In BuchungsZuordnungen.Values Where W.Anzeigen AndAlso W.Sammelbuchung.Status = BuchungsStatus.Gebucht AndAlso W.Sammelbuchung.Bereich = BuchungsBereich.Wassergabe Order By W.Datum Descending).FirstOrDefault
                    ' FirstOrDefault cannot give Nothing here after the count check above, but the
                    ' test keeps the property from failing if the collection changes between the
                    ' two queries.
                    If schl IsNot Nothing Then
                        If schl.Sammelbuchung.Details IsNot Nothing AndAlso schl.Sammelbuchung.Details.Count > 0 Then
                            Return schl.Sammelbuchung.Details(0).Menge
                        End If
                    End If
                    Return Nothing
                End Get
            End Property
#End Region
#Region "Letzte Meckansche Bearbeitung"

            Public Function LetzteMechanischeBuchung(Auftrag As Boolean) As BuchungsZuordnung
                ' Auftrag=True selects bookings with status Auftrag, and False selects Gebucht.
                ' Unlike the date properties, this query does not filter on Anzeigen. It returns
                ' Nothing when no mechanical booking has the chosen status.
                Return (From B In BuchungsZuordnungen.Values Where (B.Sammelbuchung.Status = If(Auftrag, BuchungsStatus.Auftrag, BuchungsStatus.Gebucht)) And B.Sammelbuchung.Bereich = BuchungsBereich.Mechanisch Order By B.Datum Descending).FirstOrDefault

            End Function

#End Region



#Region "Boden Proben"
            Public ReadOnly Property LetzteBemerkung As DateTime?
                Get
                    ' Latest displayed consultancy booking (area Beratung), or Nothing when there
                    ' is none.
                    If (From BB In BuchungsZuordnungen.Values Where BB.Anzeigen AndAlso BB.Sammelbuchung.Bereich = BuchungsBereich.Beratung).Count = 0 Then Return Nothing
                    Return (From B In BuchungsZuordnungen.Values Where B.Anzeigen AndAlso B.Sammelbuchung.Bereich = BuchungsBereich.Beratung Select B.Datum).Max
                End Get
            End Property
            Public ReadOnly Property LetzteNmin As DateTime?
                Get
                    ' Latest displayed Nmin booking date, with the same empty guard as the other
                    ' date properties.
                    If (From BB In BuchungsZuordnungen.Values Where BB.Anzeigen AndAlso BB.Sammelbuchung.Bereich = BuchungsBereich.NminWert).Count = 0 Then Return Nothing
                    Return (From B In BuchungsZuordnungen.Values Where B.Anzeigen AndAlso B.Sammelbuchung.Bereich = BuchungsBereich.NminWert Select B.Datum).Max
                End Get
            End Property
#End Region

            ''' <summary>
            ''' Liefert die Fläche in ha, auf volle Ar abgerundet
            ''' </summary>
            Public ReadOnly Property FlaecheAr As Double
                Get
                    ' Rounding to six places before Floor absorbs binary error. For Flaeche 2.35,
                    ' the product can come out as 234.99999999999997 and would floor to 234, but
                    ' rounding makes it 235. For Flaeche 2.34567, this gives 234.567, which floors
                    ' to 234, so the result is 2.34.
                    Return Math.Floor(Math.Round(Flaeche * 100, 6)) / 100
                End Get
            End Property
            ''' <summary>
            ''' Liefert den Rest der Fläche unterhalb eines Ar in m²
            ''' </summary>
            Public ReadOnly Property RestFlaechem2 As Integer
                Get
                    ' Continuing the example, (2.34567 − 2.34) × 10000 = 56.7, and CInt rounds
                    ' that to 57 m². CInt rounds exact halves to the even integer.
                    Return CInt((Flaeche - FlaecheAr) * 10000)
                End Get
            End Property

            ''' <summary>
            ''' ermittelt, ob der Schlag mit einem Oberflächengewässer verbunden ist. Dann ist das Element Wasserfürung gesetzt
            ''' </summary>
            Public ReadOnly Property OberflaechenGewaesser As Boolean
                Get
                    ' A Wasserfuehrung object with Id 0 or less counts as no connection.
                    Return Wasserfuehrung IsNot Nothing AndAlso Wasserfuehrung.Id > 0
                End Get
            End Property


            Public ReadOnly Property Bedarf As Integer?
                Get

                    Return 0

                End Get
            End Property


            Public Property N230 As Boolean
                Get
                    Return _N230
                End Get
                Set(value As Boolean)
                    _N230 = value
                End Set
            End Property
            Public ReadOnly Property HatPlanSorte As Boolean
                Get
                    ' True only when a planned variety is assigned. SortenListe uses it as a
                    ' fallback.
                    Return PlanSorte IsNot Nothing
                End Get
            End Property

            Public ReadOnly Property Sorten As List(Of Betriebsmittel.Sorten.Sorte)
                Get
                    Dim sortenlist = New List(Of Betriebsmittel.Sorten.Sorte)
                    ' Unlike the other queries, this one scans DataCollection and filters by the
                    ' geloescht flags of the assignment, the booking and the detail instead of by
                    ' Anzeigen.
                    For Each buchung In BuchungsZuordnungen.DataCollection
                        If buchung.Sammelbuchung.Bereich = BuchungsBereich.Bestellung AndAlso Not buchung.Sammelbuchung.geloescht AndAlso Not buchung.geloescht Then
                            For Each det In buchung.Sammelbuchung.Details
                                Dim de = TryCast(det, BeDetail)
                                If de IsNot Nothing AndAlso Not de.IstZwischenfrucht AndAlso Not de.geloescht Then
                                    ' Contains uses the Sorte's equality, so a variety sown in
                                    ' several bookings is listed once, in order of first
                                    ' appearance.
                                    If Not sortenlist.Contains(de.Mittel) Then sortenlist.Add(de.Mittel)
                                End If
                            Next

                        End If
                    Next
                    ' A new list is built on every read. Changing it does not affect the field.
                    Return sortenlist
                End Get
            End Property
            Public ReadOnly Property SortenListe As List(Of Betriebsmittel.Sorten.Sorte)
                Get
                    Dim sortenlist = New List(Of Betriebsmittel.Sorten.Sorte)
                    sortenlist.AddRange(Sorten)
                    ' The planned variety is only a fallback when no non-deleted sowing detail
                    ' names a variety.
                    If sortenlist.Count = 0 AndAlso PlanSorte IsNot Nothing AndAlso PlanSorte IsNot Nothing Then
                        sortenlist.Add(PlanSorte)
                    End If
                    ' More than four varieties collapse into a single placeholder named "Liste".
                    ' For example, five varieties give one entry, and exactly four are kept as
                    ' they are.
                    If sortenlist.Count > 4 Then
                        sortenlist.Clear()
                        sortenlist.Add(New Betriebsmittel.Sorten.Sorte(Nothing) With {.Name = "Liste"})
                    End If
                    Return sortenlist
                End Get
            End Property

            Public Function RealErtrag() As Double
                Dim ertra As Double
                ' Sums every displayed harvest booking, so several harvests of the same field add
                ' up.
                For Each buchung In (From B In BuchungsZuordnungen.DataCollection Where B.Anzeigen = True AndAlso B.Sammelbuchung.Bereich = BuchungsBereich.Ernte)
                    For Each det In buchung.Sammelbuchung.Details
                        ' DirectCast throws InvalidCastException if a harvest booking carries a
                        ' detail that is not an ErDetail.
                        Dim er = DirectCast(det, ErDetail)
                        If er.Anzeigen AndAlso Not er.Nebenprodukt Then
                            ' Each main-product quantity is converted with its dosing unit's
                            ' factor, and by-products are left out. For example, details of 5000
                            ' and 3000 with factor 1 give 8000, which the division below turns
                            ' into 80.
                            ertra = ertra + er.Menge * er.Mittel.DosierEH.Faktor
                        End If
                    Next
                Next
                RealErtrag = ertra / 100
            End Function

            Public Function RealErtragSchlag() As Double
                Dim ertra As Double
                For Each buchung In (From B In BuchungsZuordnungen.DataCollection Where B.Anzeigen = True AndAlso B.Sammelbuchung.Bereich = BuchungsBereich.Ernte)
                    For Each det In buchung.Sammelbuchung.Details
                        Dim er = DirectCast(det, ErDetail)
                        If er.Anzeigen AndAlso Not er.Nebenprodukt Then
                            ' Same sum as RealErtrag, but each quantity is also multiplied by its
                            ' booking's Einsatzflaeche. For example, 5000 × factor 1 × 2.5 gives
                            ' 12500, and the result is 125.
                            ertra = ertra + er.Menge * er.Mittel.DosierEH.Faktor * buchung.Einsatzflaeche
                        End If
                    Next
                Next
                RealErtragSchlag = ertra / 100
            End Function
#End Region
#Region "Düngebedarf zuordnung"
            <DebuggerBrowsable(DebuggerBrowsableState.Never)>
            Private _Duegebedarfsrechnugen As New ObservableCollection(Of DungBedarfswerte.DuengeBedarf)
            Public Property Duegebedarfsrechnugen As ObservableCollection(Of DungBedarfswerte.DuengeBedarf)
                Get
                    Return _Duegebedarfsrechnugen
                End Get
                Set(value As ObservableCollection(Of DungBedarfswerte.DuengeBedarf))
                    ' The setter replaces the whole instance, so handlers attached to the old
                    ' collection's CollectionChanged do not see changes to the new one.
                    _Duegebedarfsrechnugen = value
                End Set
            End Property

#End Region

        End Class
    End Class

End Namespace
