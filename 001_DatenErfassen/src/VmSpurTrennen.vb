' Splits one recorded tracking sequence into two at a point the user chooses. Trennen must run
' first: it stores the sequence and cuts its time-ordered points into segments by booked field. It
' then merges short and repeated segments, numbers them and adds a separator item. ShowTrennen
' draws the segments on a map in a dialog, where selecting a segment moves the separator behind
' it. On confirmation, segments after the separator go to a new sequence with its own collective
' booking, and the field assignments are divided between the two bookings.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Media
Imports System.Xml.Linq
Imports Datenmodel
Imports Datenmodel.Buchen
Imports Datenmodel.Buchen.Buchungen
Imports Datenmodel.Buchen.TrackingSequenzen
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Betriebe
Imports Datenmodel.GrundDaten.Saetze
Imports Datenmodel.GrundDaten.Schlaege
Imports Datenmodel.Stammdaten
Imports MapViewer

Public Class VmSpurTrennen
    Inherits ViewModelMaster
    ''' <summary>
    ''' Holds the segments plus the separator item HitTrenner; HitViewer shows them sorted by RPos.
    ''' </summary>
    Property HitListe As New ObservableCollection(Of SequensDetail)
    Private WithEvents MapView As New MapViewer.ucMapForm

    Private _AktuelleSequenz As SequensDetail
    Public Property AktuelleSequenz As SequensDetail
        Get
            Return _AktuelleSequenz
        End Get
        Set(value As SequensDetail)
            If _AktuelleSequenz Is value Then Return
            _AktuelleSequenz = value
            Dim RouteListe As New PointCollection
            If _AktuelleSequenz IsNot Nothing Then
                For Each HP In _AktuelleSequenz?.Punkte
                    RouteListe.Add(New Point(HP.Xpos, HP.YPos))
                Next
                If Not TrennungFix Then
                ' Segment positions are multiples of 10, so RPos + 1 puts the separator right
                ' after the selected segment: selecting 30 gives 31, between 30 and 40. Clearing
                ' and re-adding the sort description makes the view re-sort, since it does not
                ' re-sort on its own when a property changes.
                HitTrenner.RPos = _AktuelleSequenz.RPos + 1
                HitViewer.SortDescriptions.Clear()
                HitViewer.SortDescriptions.Add(New SortDescription("RPos", ComponentModel.ListSortDirection.Ascending))
                End If
            End If
            ' A cleared selection draws an empty point collection.
            MapView.DrawRouteTOP(RouteListe)

        End Set
    End Property

    Private _TrennungFix As Boolean
    Public Property TrennungFix As Boolean
        Get
            Return _TrennungFix
        End Get
        Set(value As Boolean)
            _TrennungFix = value
            ' The fixed state is copied to the separator item; while it is set, selecting a
            ' segment no longer moves the separator.
            HitTrenner.Fix = value
        End Set
    End Property


    Public Sub ShowTrennen()
        Dim Win As New fwpSpurTrennen
        Win.DataContext = Me
        MapView.CenterMap(True)
        Win.panContent.Children.Add(MapView)
        Dim sListe As New List(Of Schlag)
        For Each HP In HitListe
            Dim HS As Schlag = TryCast(HP.Schlag, Schlag)
            ' Only items that are Schlag instances are collected, each once, so that their
            ' outlines are drawn.
            If HS IsNot Nothing AndAlso Not sListe.Contains(HS) Then sListe.Add(HS)
            Dim PunkteListe As New List(Of Punkt)
            For Each TP In HP.Punkte
                PunkteListe.Add(New Punkt(TP.Xpos, TP.YPos))
            Next
            ' Each segment's route is labelled with its Sequenznummer, which only Schlag segments
            ' receive.
            MapView.DrawRoute(PunkteListe, HP.Sequenznummer, , , , False)
        Next
        MapView.AddAlleSchläge(sListe)
        If Win.ShowDialog Then
            ' The strict comparisons leave out the separator itself: with the separator at 31,
            ' segments 10, 20 and 30 stay and 40 and 50 move.
            Dim ML1 = From H In HitListe Where H.RPos < HitTrenner.RPos Order By H.Sequenznummer
            Dim ML2 = From H In HitListe Where H.RPos > HitTrenner.RPos Order By H.RPos
            ' If no segment lies after the separator, nothing is changed.
            If ML2.Count > 0 Then
                Dim Element2 = ML2.ElementAtOrDefault(0)
                If Element2 IsNot Nothing Then
                    Dim NeueSequenz As New TrackingSequenz(DModell.Buchungen.TrackingSequenzen)
                    NeueSequenz.CreateNewId()
                    NeueSequenz.Device = TrennSequenz.Device
                    ' The new sequence begins at the time of the first point of the earliest moved
                    ' segment, since ML2 is ordered by RPos.
                    NeueSequenz.Beginn = Stuff.timestampToDateTime(Element2.Punkte(0).Zeitpunkt)
                    NeueSequenz.abgeschlossen = True
                    Dim NeueSammelbuchung As New Sammelbuchung(DModell.Buchungen.Sammelbuchungen)
                    NeueSammelbuchung.CreateNewId()
                    NeueSequenz.Sammelbuchung = NeueSammelbuchung
                    NeueSammelbuchung.Status = Datenmodel.Buchen.BuchungsStatus.VorschlagAutodouUnberechnet

                    ' Maps each Schlag-kind segment of the kept part to its booked parent field.
                    ' Path and yard segments do not count.
                    Dim ListeBuchungen1 As New List(Of Schlag)
                    For Each HD As SequensDetail In ML1
                        If HD.SequenArt = SequenzArten.Schlag AndAlso Not ListeBuchungen1.Contains(GebuchterSchlag(HD.Schlag)) Then
                            ListeBuchungen1.Add(GebuchterSchlag(HD.Schlag))
                        End If
                    Next
                    ' Collected before the bookings move, while the split sequence still holds them all.
                    Dim ListeBuchungen2 As New List(Of Schlag)
                    For Each HD As SequensDetail In ML2
                        If HD.SequenArt = SequenzArten.Schlag AndAlso Not ListeBuchungen2.Contains(GebuchterSchlag(HD.Schlag)) Then
                            ListeBuchungen2.Add(GebuchterSchlag(HD.Schlag))
                        End If
                    Next
                    ' Runs backwards so that RemoveAt does not shift entries not yet visited. Each
                    ' assignment whose field is not visited in the kept part moves to the new
                    ' booking, including fields visited in neither part.
                    For i = TrennSequenz.Sammelbuchung.Zuordnungen.Count - 1 To 0 Step -1
                        Dim BZ As BuchungsZuordnung = TrennSequenz.Sammelbuchung.Zuordnungen(i)
                        If Not ListeBuchungen1.Contains(BZ.Schlag) Then
                            BZ.Sammelbuchung = NeueSammelbuchung
                            NeueSammelbuchung.Zuordnungen.Add(BZ)
                            TrennSequenz.Sammelbuchung.Zuordnungen.RemoveAt(i)
                        End If
                    Next
                    ' A field visited on both sides keeps its original assignment and also gets a
                    ' new one here, so it is booked in both sequences.
                    For Each S In ListeBuchungen2
                        Dim vorhanden As Boolean = False
                        For Each BZ1 In NeueSammelbuchung.Zuordnungen
                            If BZ1.Schlag Is S Then
                                vorhanden = True
                                Exit For
                            End If
                        Next
                        If Not vorhanden Then
                            Dim BZ As New BuchungsZuordnung(DModell.Buchungen.BuchungsZuordnungen)
                            BZ.CreateNewId()
                            BZ.Sammelbuchung = NeueSammelbuchung
                            BZ.Schlag = S
                            NeueSammelbuchung.Zuordnungen.Add(BZ)
                        End If
                    Next

                    TrennSequenz.abgeschlossen = True
                    ' A booking left with no assignments is not saved. The sequence is pointed at
                    ' the shared empty booking instead.
                    If TrennSequenz.Sammelbuchung.Zuordnungen.Count = 0 Then
                        TrennSequenz.Sammelbuchung = DModell.Buchungen.TrackingSequenzen.LeerADSammelbuchung
                    Else
                        TrennSequenz.Sammelbuchung.Speichern()
                    End If
                    If NeueSammelbuchung.Zuordnungen.Count = 0 Then
                        NeueSequenz.Sammelbuchung = DModell.Buchungen.TrackingSequenzen.LeerADSammelbuchung
                    Else
                        NeueSammelbuchung.Speichern()
                    End If
                    ' Runs only after both bookings are settled, and the new sequence is saved
                    ' after it.
                    NeueSequenz.PunkteSpeichernTeilenNach(TrennSequenz)
                    NeueSequenz.Speichern()

                    DModell.Buchungen.TrackingSequenzen.SequenzReset(NeueSequenz.Id, True)

                    ' The original sequence's times are reset before both sequences are reset by
                    ' Id.
                    TrennSequenz.ResetZeiten()
                    DModell.Buchungen.TrackingSequenzen.SequenzReset(TrennSequenz.Id, True)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the booked field of the split sequence that is, or contains as sub-field, the given segment field.
    ''' </summary>
    Private Function GebuchterSchlag(S As Object) As Schlag
        For Each BZ In TrennSequenz.Sammelbuchung.Zuordnungen
            If BZ.Schlag Is S Then Return BZ.Schlag
            ' Sub-fields are searched only when the field has TeilschlagSkizzen set and a
            ' SatzListe, the same condition Trennen uses to pick a sub-field. Nothing is returned
            ' when no assignment matches.
            If BZ.Schlag.TeilschlagSkizzen AndAlso BZ.Schlag.SatzListe IsNot Nothing Then
                For Each TS In BZ.Schlag.SatzListe
                    If TS Is S Then Return BZ.Schlag
                Next
            End If
        Next
        Return Nothing
    End Function

    Private _ZeigeLinie As Boolean
    Public Property ZeigeLinie As Boolean
        Get
            Return _ZeigeLinie
        End Get
        Set(value As Boolean)
            _ZeigeLinie = value
            OnPropertyChanged("ZeigeLinie")
        End Set
    End Property


    Public ReadOnly Property Datum As Date
        Get
            Try
                ' With no segments the index fails and the default Date is returned.
                Return HitListe(0).Beginn
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property


    ''' <summary>
    ''' A start value of 11 places the separator after the first segment (10) and before the second
    ''' (20) until the user moves it.
    ''' </summary>
    Private HitTrenner As New SequensDetail With {.SequenArt = SequenzArten.Trenner, .RPos = 11}
    Private TrennSequenz As TrackingSequenz

    Public Property HitViewer As New ListCollectionView(HitListe)
    Public Sub Trennen(AktuelleSequenz As TrackingSequenz)
        TrennSequenz = AktuelleSequenz
        Dim SQart As SequenzArten
        Dim BisherSQart As SequenzArten
        Dim Akt As New SequensDetail
        Dim AktuellerSchlag As SchlagSatzMaster = Nothing
        Dim SchlagListe As New List(Of Schlag)
        ' Only fields booked on the sequence are considered, each once.
        For Each BZ In AktuelleSequenz.Sammelbuchung.Zuordnungen
            If Not SchlagListe.Contains(BZ.Schlag) Then SchlagListe.Add(BZ.Schlag)
        Next
        Dim TP = From P In AktuelleSequenz.PunktListe Order By P.Zeitpunkt
        Dim Position As Integer
        Dim pNr As Integer
        For Each HP In TP
            Dim AP As New Punkt(HP.Xpos, HP.YPos)
            ' While points stay inside the current segment's field or sub-field, they extend it
            ' without searching again.
            If Akt?.Schlag IsNot Nothing AndAlso Akt.Schlag.GeoDaten.PointInArea(AP) Then
                Akt.Punkte.Add(HP)
            Else
                SQart = SequenzArten.Weg
                AktuellerSchlag = Nothing
                ' The first booked field containing the point wins, narrowed to the first of its
                ' sub-fields whose area contains the point.
                For Each S In SchlagListe
                    If S.GeoDaten.PointInArea(AP) Then
                        AktuellerSchlag = S
                        If S.TeilschlagSkizzen AndAlso S.SatzListe IsNot Nothing Then
                            For Each TS In S.SatzListe
                                If TS.GeoDaten IsNot Nothing AndAlso TS.GeoDaten.PointInArea(AP) Then
                                    AktuellerSchlag = TS
                                    Exit For
                                End If
                            Next
                        End If
                        ' The segment kind comes from the main crop of the booked field, never
                        ' from the sub-field.
                        If S.Hauptkultur.AltId = 240 Then
                            SQart = SequenzArten.Hofstelle
                        ElseIf S.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "X" AndAlso S.Hauptkultur.AltId <> 219 Then
                            SQart = SequenzArten.XSchlag
                        Else
                            SQart = SequenzArten.Schlag
                        End If
                        Exit For
                    End If
                Next
                ' Consecutive path points extend one segment. Any other point starts a new
                ' segment, because it is outside the current field.
                If BisherSQart = SequenzArten.Weg AndAlso SQart = SequenzArten.Weg Then
                    Akt.Punkte.Add(HP)

                Else
                    Akt = New SequensDetail
                    Akt.Punkte.Add(HP)
                    Akt.Schlag = AktuellerSchlag
                    Akt.SequenArt = SQart
                    HitListe.Add(Akt)
                End If

                BisherSQart = SQart

            End If
        Next

        ' Runs backwards and merges each segment of at most 3 points into its predecessor; the
        ' first segment is never merged. Counts 50, 2, 40 become 52, 40.
        For i = HitListe.Count - 1 To 1 Step -1
            If HitListe(i).Punkte.Count <= 3 Then
                HitListe(i - 1).Punkte.AddRange(HitListe(i).Punkte.ToList)
                HitListe.Remove(HitListe(i))
            End If
        Next

        ' Merging can leave neighbours with the same field, including two path segments with no
        ' field, so these are joined again.
        For i = HitListe.Count - 1 To 1 Step -1
            If HitListe(i).Schlag Is HitListe(i - 1).Schlag Then
                HitListe(i - 1).Punkte.AddRange(HitListe(i).Punkte.ToList)
                HitListe.Remove(HitListe(i))
            End If
        Next

        Dim Vorheriges As SequensDetail = Nothing
        For Each DT In HitListe
            ' Positions 10, 20, 30… leave gaps so the separator can sit between two segments at
            ' +1.
            Position += 10
            DT.RPos = Position
            ' Each segment also gets the first point of the next one, so the drawn routes join.
            If Vorheriges IsNot Nothing Then Vorheriges.Punkte.Add(DT.Punkte(0))
            Vorheriges = DT
            If DT.SequenArt = SequenzArten.Schlag Then
                pNr += 1
                DT.Sequenznummer = pNr
            End If

        Next

        ' Added after numbering so the separator gets no position from the loop; the sort places
        ' it by its own RPos.
        HitListe.Add(HitTrenner)

        HitViewer.SortDescriptions.Add(New SortDescription("RPos", ComponentModel.ListSortDirection.Ascending))

    End Sub

End Class
