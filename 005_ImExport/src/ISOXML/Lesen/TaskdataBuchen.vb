' Turns analysed ISO 11783 task data into booking proposals: one import record per file path,
' collective bookings built from consecutive tasks, and per-field assignments under them.
' BuchungErstellen first tallies field counts and tasks without a machine combination, then walks
' the tasks in order. For each task, SBuchungAbgleich either keeps the current collective booking
' or closes it and gets another from SammelBuchungErstellen. Field assignments already recorded in
' the parent analysis are reused and refreshed; others are matched inside the collective booking
' or created. Task seconds gather in DauerSekunden until BuchungAbschliessen writes them as total
' hours and resets the counter.
Imports Datenmodel
Imports Datenmodel.Buchen
Imports Datenmodel.Buchen.IsoXmlBuchungsInfos
Imports Datenmodel.GrundDaten.Arbeitsgaenge
Imports Datenmodel.GrundDaten.Maschinen.Fendt
Imports Datenmodel.GrundDaten.Schlaege
Imports Datenmodel.Stuff
Imports Datenmodel.Stuff.Selectoren

Namespace ISOXML.Lesen

    Public Class TaskdataBuchen
        Inherits ViewModelMaster

        ''' <summary>
        ''' Supplies TSKZuodrdnungMAP, which maps a task key to an assignment already recorded, and
        ''' TaskHash for new import records.
        ''' </summary>
        Private Parent As TaskDataAnalyse
        Private BuchungsModus As BuchungsModi

        ''' <summary>
        ''' Collective bookings created or reused by BuchungErstellen; each is added once, even when
        ''' several consecutive tasks share it.
        ''' </summary>
        Public SBListe As New List(Of Sammelbuchung)
        Public RBListe As New List(Of Sammelbuchung)

        ''' <summary>
        ''' Links an assignment to the task that produced it. Set for new assignments and for those
        ''' reused from the parent's map, but not for those found inside the collective booking.
        ''' </summary>
        Public ZO2TSKmap As New Dictionary(Of BuchungsZuordnung, TSKinfo)

        ''' <summary>
        ''' BuchungErstellen adds to these results and never resets them, so repeated calls on one
        ''' instance accumulate them; ErkannteSchläge sums the field counts of all tasks.
        ''' </summary>
        Public HatNichtzugeordnete As Boolean
        Public ErkannteSchläge As Integer
        Public UnbekannteMaschinen As Boolean

        Public TSK_mit_unbekannte_Maschinen As New List(Of String)


        Public IsoBuchung As IsoXmlBuchungsInfo

        ''' <summary>
        ''' Seconds of the tasks in the current collective booking, added per task and consumed by
        ''' BuchungAbschliessen.
        ''' </summary>
        Private DauerSekunden As Integer
        Private BuDetail As BuchungsDetailElementMaster
        Public Sub New(P As TaskDataAnalyse)
            Parent = P
        End Sub

        ''' <summary>
        ''' TSKDataListe is enumerated as TSKinfo items, and its order matters because each task is
        ''' grouped by comparison with the collective booking of the task before it.
        ''' </summary>
        Public Sub BuchungErstellen(TSKDataListe As IEnumerable, Modus As BuchungsModi, Pfad As String)
            BuchungsModus = Modus
            IsoBuchung = Nothing
            IsoBuchung = DModell.Buchungen.IsoXmlBuchungsInfos.IsoXmlBuchungsListe.Values.Where(Function(IsB As IsoXmlBuchungsInfo) IsB.DateiPfad = Pfad).FirstOrDefault ' Nur manchmal
            ' A new import record is made only when no existing record has this path; an existing
            ' record keeps its id and date but still gets the status below.
            If IsoBuchung Is Nothing Then
                IsoBuchung = New IsoXmlBuchungsInfo(DModell.Buchungen.IsoXmlBuchungsInfos)
                IsoBuchung.CreateNewId()
                IsoBuchung.Datum = Now
                IsoBuchung.DateiPfad = Pfad
                IsoBuchung.TSKHashcode = Parent.TaskHash
            End If

            IsoBuchung.Status = Buchen.IsoXmlBuchungsStatus.VorschlagGebucht

            Dim Buchungsliste As New List(Of TSKinfo)

            Dim VGTSK As TSKinfo = Nothing
            ' The first pass only gathers flags and copies the tasks, so the booking pass below
            ' runs over a plain list.
            For Each xTsk As TSKinfo In TSKDataListe
                If VGTSK Is Nothing Then VGTSK = xTsk
                Buchungsliste.Add(xTsk)

                If xTsk.HatNichtzugeordete Then Me.HatNichtzugeordnete = True
                ErkannteSchläge += xTsk.SchlagMAP.Count
                If xTsk.MaschinenKombi Is Nothing Then
                    UnbekannteMaschinen = True
                    TSK_mit_unbekannte_Maschinen.Add(xTsk.Key)
                End If
            Next

            Dim SammelBuchung As Sammelbuchung = Nothing
            Dim AngelegteBuchung As Boolean = False
            Dim ZOrdnung As BuchungsZuordnung = Nothing

            For Each TSKinfo As TSKinfo In Buchungsliste
                AngelegteBuchung = False
                ' Runs before this task's seconds are added, so a collective booking closed inside
                ' SBuchungAbgleich gets only the seconds of earlier tasks.
                SammelBuchung = SBuchungAbgleich(SammelBuchung, TSKinfo)
                ' Consecutive tasks return the same object, so the Contains check keeps the list
                ' free of duplicates.
                If SBListe.Contains(SammelBuchung) = False Then SBListe.Add(SammelBuchung)
                TSKinfo.Sammelbuchung = SammelBuchung
                DauerSekunden += TSKinfo.Sekunden
                For Each Schlag As KeyValuePair(Of Schlag, ISOxmlSchlag) In TSKinfo.SchlagMAP
                    AngelegteBuchung = False
                    ' An assignment already known for this task is reused for its own field (or
                    ' the task's only field) and its date and duration are refreshed; other fields
                    ' of the task are handled like those of an unknown task.
                    If Parent.TSKZuodrdnungMAP.ContainsKey(TSKinfo.Key) AndAlso (TSKinfo.SchlagMAP.Count = 1 OrElse Parent.TSKZuodrdnungMAP(TSKinfo.Key).Schlag Is Schlag.Key) Then
                        AngelegteBuchung = True
                        ZOrdnung = Parent.TSKZuodrdnungMAP(TSKinfo.Key)
                        ZO2TSKmap(ZOrdnung) = TSKinfo
                        If TSKinfo.ArbeitsEnde.HasValue Then ZOrdnung.Datum = TSKinfo.ArbeitsEnde.Value
                        ' Hours per unit of field area, e.g. 7200 s on a 4.0 field gives 2 / 4 =
                        ' 0.5; with several fields the field's own begin and end window counts.
                        If TSKinfo.SchlagMAP.Count = 1 Then
                            ZOrdnung.Dauer = Math.Round(((TSKinfo.Sekunden / 3600) / Schlag.Key.Flaeche), 4)
                        ElseIf TSKinfo.SchlagMAP.Item(Schlag.Key).Endzeitpunkt.HasValue Then
                            ZOrdnung.Datum = TSKinfo.SchlagMAP.Item(Schlag.Key).Endzeitpunkt.Value
                            ZOrdnung.Dauer = Math.Round((DateDiff(DateInterval.Second, TSKinfo.SchlagMAP.Item(Schlag.Key).BeginnZeitpunkt, TSKinfo.SchlagMAP.Item(Schlag.Key).Endzeitpunkt.Value) / 3600) / Schlag.Key.Flaeche, 4)
                        End If
                    Else
                        ' Looks for an assignment of the same field in the collective booking; the
                        ' last match wins, and its date, duration and ZO2TSKmap entry are left
                        ' unchanged.
                        For Each SammelZuordnung As BuchungsZuordnung In SammelBuchung.Zuordnungen
                            If SammelZuordnung.Schlag Is Schlag.Key Then
                                AngelegteBuchung = True
                                ZOrdnung = SammelZuordnung
                            End If
                        Next
                    End If
                    If AngelegteBuchung = False Then
                        ZOrdnung = New BuchungsZuordnung(DModell.Buchungen.BuchungsZuordnungen)
                        ZO2TSKmap(ZOrdnung) = TSKinfo
                        ZOrdnung.CreateNewId()
                        ZOrdnung.TSK = TSKinfo.Key
                        ZOrdnung.Schlag = Schlag.Key
                        ZOrdnung.Sammelbuchung = SammelBuchung
                        SammelBuchung.Zuordnungen.Add(ZOrdnung)
                        ' With a single field, the date prefers the task's end and falls back to
                        ' the field's begin.
                        If TSKinfo.SchlagMAP.Count = 1 Then
                            If TSKinfo.ArbeitsEnde.HasValue Then
                                ZOrdnung.Datum = TSKinfo.ArbeitsEnde.Value
                            Else
                                ZOrdnung.Datum = TSKinfo.SchlagMAP.Item(Schlag.Key).BeginnZeitpunkt
                            End If
                            ZOrdnung.Dauer = Math.Round(((TSKinfo.Sekunden / 3600) / Schlag.Key.Flaeche), 4)
                        Else
                            ' With several fields, only the field's own window counts, e.g. 10:00
                            ' to 10:45 gives 2700 s = 0.75 h, which on an area of 3 gives 0.25.
                            If TSKinfo.SchlagMAP.Item(Schlag.Key).Endzeitpunkt.HasValue Then
                                ZOrdnung.Datum = TSKinfo.SchlagMAP.Item(Schlag.Key).Endzeitpunkt.Value
                                ZOrdnung.Dauer = Math.Round((DateDiff(DateInterval.Second, TSKinfo.SchlagMAP.Item(Schlag.Key).BeginnZeitpunkt, TSKinfo.SchlagMAP.Item(Schlag.Key).Endzeitpunkt.Value) / 3600) / Schlag.Key.Flaeche, 4)
                            Else
                                ' Without a field end, the date is the field's begin, replaced by
                                ' the task's end when the begin is the default value; Dauer stays
                                ' unset.
                                ZOrdnung.Datum = TSKinfo.SchlagMAP.Item(Schlag.Key).BeginnZeitpunkt
                                If ZOrdnung.Datum = Nothing AndAlso TSKinfo.ArbeitsEnde.HasValue Then ZOrdnung.Datum = TSKinfo.ArbeitsEnde.Value
                            End If
                        End If
                    End If
                Next
                ' ZOrdnung now holds the assignment of the task's last field, so the partial area
                ' goes only there; the field count check keeps it from landing on an earlier
                ' task's assignment.
                If TSKinfo IsNot Nothing AndAlso TSKinfo.TeilFlaeche > 0 AndAlso TSKinfo.SchlagMAP.Count > 0 Then
                    ZOrdnung.Teilflaeche = TSKinfo.TeilFlaeche
                End If
            Next
            ' Closes the collective booking of the final task, which no later SBuchungAbgleich
            ' call would close.
            BuchungAbschliessen(SammelBuchung)
        End Sub

        ''' <summary>
        ''' Starts a new collective booking when there is none, when the machine combination is a
        ''' different object, or when the task ends more than 5 hours after the booking's FirstDate.
        ''' For example, FirstDate 08:00 and a task end of 15:00 give 7, so a new booking starts; an
        ''' end of 12:00 gives 4, so the booking is kept. A task without an end never splits on
        ''' time.
        ''' </summary>
        Private Function SBuchungAbgleich(AlteSBuchung As Sammelbuchung, xTSK As TSKinfo) As Sammelbuchung
            If AlteSBuchung Is Nothing Then
                Return SammelBuchungErstellen(xTSK)
            ElseIf AlteSBuchung.MaschinenKombi IsNot xTSK.MaschinenKombi Then
                BuchungAbschliessen(AlteSBuchung)
                Return SammelBuchungErstellen(xTSK)
            ElseIf xTSK.ArbeitsEnde.HasValue AndAlso DateDiff(DateInterval.Hour, AlteSBuchung.FirstDate, xTSK.ArbeitsEnde.Value) > 5 Then
                BuchungAbschliessen(AlteSBuchung)
                Return SammelBuchungErstellen(xTSK)
            Else
                Return AlteSBuchung
            End If
        End Function

        ''' <summary>
        ''' Reuses the collective booking of the task's recorded assignment only when every shown
        ''' assignment in it is also in the parent's map. Otherwise, or when the task has no
        ''' recorded assignment, it builds a new booking.
        ''' </summary>
        Private Function SammelBuchungErstellen(xTSK As TSKinfo) As Sammelbuchung

            Dim NeueBuchungErforderlich As Boolean
            Dim SBuchung As Sammelbuchung = Nothing

            If Parent.TSKZuodrdnungMAP.ContainsKey(xTSK.Key) Then
                SBuchung = Parent.TSKZuodrdnungMAP(xTSK.Key).Sammelbuchung
                Dim ZOListe As New List(Of BuchungsZuordnung)
                For Each zO As BuchungsZuordnung In SBuchung.Zuordnungen
                    If zO.Anzeigen Then ZOListe.Add(zO)
                Next
                ' Removing every assignment the parent knows leaves only shown assignments from
                ' elsewhere; an empty remainder sets the flag, which keeps the existing booking.
                For Each xZuordnung As BuchungsZuordnung In Parent.TSKZuodrdnungMAP.Values
                    ZOListe.Remove(xZuordnung)
                Next
                If ZOListe.Count = 0 Then NeueBuchungErforderlich = True
            End If

            If NeueBuchungErforderlich = False Then
                SBuchung = New Sammelbuchung(DModell.Buchungen.Sammelbuchungen)
                SBuchung.CreateNewId()
                SBuchung.MaschinenKombi = xTSK.MaschinenKombi
                SBuchung.Taetigkeit = xTSK.MaschinenKombi?.Standardtaetigkeit
                ' An activity taken from the machine combination is dropped when its Bereich is
                ' "U".
                If SBuchung.Taetigkeit IsNot Nothing AndAlso SBuchung.Taetigkeit.Bereich = "U" Then SBuchung.Taetigkeit = Nothing
                SBuchung.Bereich = BuchungsBereich.Mechanisch

                BuDetail = Nothing

                SBuchung.BuchungsHerkunft = Buchungsherkuenfte.ISO11783

                ' Ids 1 to 7 choose the booking area, and any other id keeps Mechanisch. For ids 2
                ' to 7, a missing activity is filled with a fixed work step looked up through
                ' KeyFunktionen.
                Select Case xTSK.MaschinenKombi?.Einsatzbereich.Id
                    Case 1
                        SBuchung.Bereich = BuchungsBereich.Mechanisch
                    Case 2
                        SBuchung.Bereich = BuchungsBereich.Bestellung
                        If SBuchung.Taetigkeit Is Nothing Then
                            SBuchung.Taetigkeit = DModell.Grunddaten.Arbeitsgaenge.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Arbeitsgang, 8, Nothing).Value)
                        End If

                    Case 3
                        SBuchung.Bereich = BuchungsBereich.Pflanzenschutz
                        If SBuchung.Taetigkeit Is Nothing Then
                            SBuchung.Taetigkeit = DModell.Grunddaten.Arbeitsgaenge.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Arbeitsgang, 41, Nothing).Value)
                        End If

                    Case 4
                        SBuchung.Bereich = BuchungsBereich.Mineraldüngung
                        If SBuchung.Taetigkeit Is Nothing Then
                            SBuchung.Taetigkeit = DModell.Grunddaten.Arbeitsgaenge.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Arbeitsgang, 35, Nothing).Value)
                        End If
                    Case 5
                        SBuchung.Bereich = BuchungsBereich.Wirtschaftsdünger
                        If SBuchung.Taetigkeit Is Nothing Then
                            SBuchung.Taetigkeit = DModell.Grunddaten.Arbeitsgaenge.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Arbeitsgang, 30, Nothing).Value)
                        End If
                    Case 6
                        SBuchung.Bereich = BuchungsBereich.Wassergabe
                        If SBuchung.Taetigkeit Is Nothing Then
                            SBuchung.Taetigkeit = DModell.Grunddaten.Arbeitsgaenge.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Arbeitsgang, 80, Nothing).Value)
                        End If
                    Case 7
                        SBuchung.Bereich = BuchungsBereich.Ernte
                        If SBuchung.Taetigkeit Is Nothing Then
                            SBuchung.Taetigkeit = DModell.Grunddaten.Arbeitsgaenge.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Arbeitsgang, 200, Nothing).Value)
                        End If

                End Select

            End If

            ' Runs for reused and new bookings alike, so IsoBuchung must already be set, as
            ' BuchungErstellen does before grouping.
            SBuchung.IsoXmlBuchungsInfo = IsoBuchung

            ' Any mode other than Agrirouter yields VorschlagTaskdata.
            If BuchungsModus = BuchungsModi.Agrirouter Then
                SBuchung.Status = BuchungsStatus.VorschlagAgriRouter
            ElseIf BuchungsModus = BuchungsModi.TaskdataEinlesen Then
                SBuchung.Status = BuchungsStatus.VorschlagTaskdata
            Else
                SBuchung.Status = BuchungsStatus.VorschlagTaskdata
            End If

            Return SBuchung
        End Function

        ''' <summary>
        ''' For example, 5400 s gives a GesamtDauer of 1.5. A counter of zero leaves GesamtDauer
        ''' unchanged, and the reset lets the next collective booking start from zero.
        ''' </summary>
        Private Sub BuchungAbschliessen(Sbuchung As Sammelbuchung)
            If DauerSekunden > 0 Then
                Sbuchung.GesamtDauer = Math.Round((DauerSekunden / 3600), 4)
            End If
            DauerSekunden = 0
        End Sub


    End Class

End Namespace
