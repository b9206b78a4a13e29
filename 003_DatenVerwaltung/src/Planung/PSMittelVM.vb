' VmPSMittel rates one PsMittel from its booking assignments. Its Bewerten sums area shares into
' Anzahl, amounts into Menge and Wirkstoff amounts into WSmap, then compares Anzahl with
' MaxAnzahl. VmSatzPS first calls Bewerten on every VmPSMittel and merges their WSmap entries into
' its own WSMap. It then walks its VmMittelPlanung entries sorted by Zuordnung.Datum, passing each
' one the running count for its PsMittel and adding up the planned amounts. Bewertung, Anzahl,
' Menge and WSMap are filled only by Bewerten, so it must run before they are read.
Imports System.Windows.Data
Imports Datenmodel
Namespace Planung


    Public Class VmPSMittel
        Public Property PSMittel As Datenmodel.Betriebsmittel.PsMittel
        ''' <summary>
        ''' Bewerten, Zuordnung, Datum and Buchungen all read from these booking assignments.
        ''' </summary>
        Public Property Zuodrnungen As ObjectModel.ObservableCollection(Of Buchen.BuchungsZuordnung) = New ObjectModel.ObservableCollection(Of Buchen.BuchungsZuordnung)
        ''' <summary>
        ''' Filled by Bewerten and merged by VmSatzPS.Bewerten.
        ''' </summary>
        Friend WSmap As Dictionary(Of GrundDaten.PSWirkstoffe.PSwirkstoff, Double) = New Dictionary(Of GrundDaten.PSWirkstoffe.PSwirkstoff, Double)
        Public ReadOnly Property Zuordnung As Object
            Get
                ' Returns the first assignment; on an empty collection this throws
                ' ArgumentOutOfRangeException.
                Return Zuodrnungen(0)
            End Get

        End Property
        Public ReadOnly Property Datum As Date
            Get

                ' Latest booking date; Max on an empty collection throws
                ' InvalidOperationException.
                Return Zuodrnungen.Max(Function(B) B.Datum)
            End Get
        End Property
        Public Property Status As Object = 0
        ''' <summary>
        ''' Anzahl, Menge and WSmap are reset first, so rating again starts from zero.
        ''' </summary>
        Public Sub Bewerten()
            ' Fache is the share of the reference area treated by one assignment.
            Dim Fache As Double
            Dim GMenge As Double
            Anzahl = 0
            Menge = 0
            WSmap.Clear()
            For Each BZ1 As Buchen.BuchungsZuordnung In Zuodrnungen
                ' Holds this assignment's amount before it is scaled by Fache.
                GMenge = 0
                For Each Det1 As Buchen.BuchungsDetailElementMaster In BZ1.Sammelbuchung.Details
                    If Det1.Mittel Is PSMittel Then
                        Dim DET2 As Buchen.PsDetail = TryCast(Det1, Buchen.PsDetail)
                        If Not DET2 Is Nothing AndAlso DET2.Ind1 IsNot Nothing Then
                            ' MaxAnzahl keeps the largest MaxAnwendung seen. It is not reset here,
                            ' so it can keep a value from an earlier call.
                            If MaxAnzahl < DET2.Ind1.MaxAnwendung Then MaxAnzahl = DET2.Ind1.MaxAnwendung

                        End If
                        ' Summed over all matching details of the booking.
                        GMenge += DET2.Menge * BZ1.Faktor
                        Dim PSMittel As Datenmodel.Betriebsmittel.PsMittel = DET2.Mittel
                        For Each WS1 As GrundDaten.PSWirkstoffGehalte.PSWirkstoffGehalt In PSMittel.WirkstoffListe
                            If Not WS1.Wirkstoff Is Nothing Then
                                ' Adds content times GrundMenge times Faktor, e.g. 0.5 × 4 × 1
                                ' adds 2 for that Wirkstoff.
                                WSmap(WS1.Wirkstoff) += WS1.Menge * DET2.GrundMenge * BZ1.Faktor
                            Else
                                ' An entry without a Wirkstoff adds nothing; only the agent's name
                                ' goes to debug output.
                                Debug.WriteLine(PSMittel.Name)
                            End If
                        Next
                    End If
                Next
                ' Without a Satz the Schlag area is the reference. With a Satz its area is used,
                ' unless Einsatzflaeche exceeds it; then the Schlag area is used.
                If BZ1.Satz Is Nothing Then
                    Fache = BZ1.Einsatzflaeche / BZ1.Schlag.Flaeche
                Else
                    If BZ1.Einsatzflaeche > BZ1.Satz.Flaeche Then
                        Fache = BZ1.Einsatzflaeche / BZ1.Schlag.Flaeche
                    Else
                        ' E.g. Einsatzflaeche 2 on a Satz of 4 gives Fache 0.5, so this assignment
                        ' counts as half an application.
                        Fache = BZ1.Einsatzflaeche / BZ1.Satz.Flaeche
                    End If


                End If
                ' Applications are counted as area shares, so two half-area treatments sum to 1.
                Anzahl += Fache
                Menge += GMenge * Fache

            Next
            ' Bewertung is 0 when no maximum is known; otherwise it is 1 below, 2 equal to or 3
            ' above MaxAnzahl, using Anzahl rounded to one decimal. E.g. MaxAnzahl 2 with Anzahl
            ' 1.96 rounds to 2.0 and gives 2.
            If MaxAnzahl = 0 Then
                Bewertung = 0
            Else
                If Math.Round(Anzahl, 1) < MaxAnzahl Then
                    Bewertung = 1
                Else
                    If Math.Round(Anzahl, 1) = MaxAnzahl Then
                        Bewertung = 2
                    Else
                        Bewertung = 3
                    End If
                End If
            End If
        End Sub
        Public Property Bewertung As Integer

        Public Property Anzahl As Double
        Public Property MaxAnzahl As Integer
        Public Property Menge As Double
        Private GMenge As Double
        ''' <summary>
        ''' Built anew on every read: one VmBuchung per assignment, with one VmBuDetail for every
        ''' detail of its Sammelbuchung, not only the details of this PsMittel.
        ''' </summary>
        Public ReadOnly Property Buchungen As List(Of VmBuchung)
            Get
                Dim b As List(Of VmBuchung) = New List(Of VmBuchung)
                For Each BZ In Zuodrnungen
                    Dim VBu As VmBuchung = New VmBuchung With {
                                        .Datum = BZ.Datum}
                    b.Add(VBu)
                    Dim TF As Double
                    For Each Det1 As Buchen.BuchungsDetailElementMaster In BZ.Sammelbuchung.Details
                        TF = 0
                        ' TF is Einsatzflaeche only when it is smaller than the reference area
                        ' (the Satz, else the Schlag). A full-area treatment gets 0, e.g.
                        ' Einsatzflaeche 10 on a Schlag of 10.
                        If BZ.Satz Is Nothing Then
                            If BZ.Schlag.Flaeche > BZ.Einsatzflaeche Then
                                TF = BZ.Einsatzflaeche
                            End If
                        Else
                            If BZ.Satz.Flaeche > BZ.Einsatzflaeche Then
                                TF = BZ.Einsatzflaeche
                            End If
                        End If
                        VBu.Details.Add(New VmBuDetail With {.Detail = Det1, .RefMittel = PSMittel, .TF = TF})
                    Next
                Next
                Return b
            End Get
        End Property
    End Class

    ''' <summary>
    ''' View model for one Satz. It combines recorded applications (PSMittel) and planned ones
    ''' (Planungen), and Bewerten merges both into WSMap.
    ''' </summary>
    Public Class VmSatzPS
        Inherits SatzMaster
        Public Property PSMittel As ObjectModel.ObservableCollection(Of VmPSMittel) = New ObjectModel.ObservableCollection(Of VmPSMittel)
        Public Property Planungen As ObjectModel.ObservableCollection(Of VmMittelPlanung) = New ObjectModel.ObservableCollection(Of VmMittelPlanung)
        ''' <summary>
        ''' Bewerten sorts this view by date so that plans are rated in time order.
        ''' </summary>
        Public Property PlanungsView As ListCollectionView = New ListCollectionView(Planungen)
        Public ReadOnly Property WZDatum As Date?
            Get
                ' A Satz with an Id uses its own PSInfo; otherwise the Schlag's PSInfo is used.
                If Satz.Id.HasValue Then Return Satz.PSInfo.Wartezeit
                Return Satz.Schlag.PSInfo.Wartezeit
            End Get
        End Property

        Public ReadOnly Property CuMenge As Double?
            Get
                Dim _Cu As Double?
                ' An empty Guid takes the Schlag's KupferMenge; otherwise the Satz's own value is
                ' used.
                If Satz.Id = Guid.Empty Then
                    _Cu = Satz.Schlag.PSInfo.KupferMenge
                Else
                    _Cu = Satz.PSInfo.KupferMenge
                End If
                ' Only values strictly between 0 and 10000000 are returned; 0, larger values and
                ' missing values give Nothing.
                If _Cu < 10000000 AndAlso _Cu > 0 Then
                    Return _Cu
                Else
                    Return Nothing
                End If
            End Get
        End Property
        Public Property WSMap As Dictionary(Of GrundDaten.PSWirkstoffe.PSwirkstoff, WirkStoffMenge) = New Dictionary(Of GrundDaten.PSWirkstoffe.PSwirkstoff, WirkStoffMenge)
        Public Overrides Sub Bewerten()
            ' Running application count per PsMittel, first from the recorded bookings and then
            ' continued by each plan.
            Dim AnzList As Dictionary(Of Datenmodel.Betriebsmittel.PsMittel, PSAnzhl) = New Dictionary(Of Datenmodel.Betriebsmittel.PsMittel, PSAnzhl)
            Dim WSM As WirkStoffMenge
            WSMap.Clear()
            For Each ps As VmPSMittel In PSMittel
                ' Rated first so that its WSmap and Anzahl are current before they are merged.
                ps.Bewerten()
                For Each Ws As KeyValuePair(Of GrundDaten.PSWirkstoffe.PSwirkstoff, Double) In ps.WSmap
                    If WSMap.ContainsKey(Ws.Key) = False Then
                        WSMap(Ws.Key) = New WirkStoffMenge(Ws.Key)
                    End If
                    WSM = WSMap(Ws.Key)
                    ' PSMListe lists each contributing PsMittel once.
                    If WSM.PSMListe.Contains(ps.PSMittel) = False Then
                        WSM.PSMListe.Add(ps.PSMittel)
                    End If
                    WSM.Menge += Ws.Value
                Next

                ' Dictionary.Add throws on a duplicate key, so each PsMittel may appear in only
                ' one VmPSMittel.
                AnzList.Add(ps.PSMittel, New PSAnzhl With {.Anzahl = ps.Anzahl, .PSMittel = ps.PSMittel})
            Next
            ' Ascending date order makes each plan receive the count reached by all earlier
            ' bookings and plans.
            PlanungsView.SortDescriptions.Add(New ComponentModel.SortDescription("Zuordnung.Datum", ComponentModel.ListSortDirection.Ascending))
            For Each Pl1 As VmMittelPlanung In PlanungsView
                Dim Anzahl2 As PSAnzhl
                If AnzList.ContainsKey(Pl1.PSMittel) Then
                    Anzahl2 = AnzList(Pl1.PSMittel)
                Else
                    ' A plan for a PsMittel with no recorded bookings starts its count at 0.
                    Anzahl2 = New PSAnzhl With {.PSMittel = Pl1.PSMittel}
                    AnzList.Add(Anzahl2.PSMittel, Anzahl2)
                End If
                ' The returned count is stored, so the next plan of the same PsMittel continues
                ' from it.
                Anzahl2.Anzahl = Pl1.Bewerten(Anzahl2.Anzahl)

                For Each Ws1 As KeyValuePair(Of GrundDaten.PSWirkstoffe.PSwirkstoff, Double) In Pl1.WSMap
                    If WSMap.ContainsKey(Ws1.Key) = False Then
                        WSMap(Ws1.Key) = New WirkStoffMenge(Ws1.Key)
                    End If
                    WSM = WSMap(Ws1.Key)
                    If WSM.PSMListe.Contains(Pl1.PSMittel) = False Then
                        WSM.PSMListe.Add(Pl1.PSMittel)
                    End If
                    ' Planned amounts go to PlanMenge, kept apart from the recorded Menge.
                    WSM.PlanMenge += Ws1.Value
                Next
            Next
        End Sub
        ''' <summary>
        ''' Pairs a PsMittel with its running count inside Bewerten.
        ''' </summary>
        Private Class PSAnzhl
            Public Property PSMittel As Datenmodel.Betriebsmittel.PsMittel
            Public Property Anzahl As Double
        End Class
        Public Overrides ReadOnly Property GesamtZahl As Integer
            Get
                ' Counts recorded and planned entries together.
                Return PSMittel.Count + Planungen.Count
            End Get
        End Property
    End Class

End Namespace
