' Keeps device tracking sessions as a database-backed collection and loads, splits, merges and
' stores their recorded coordinate points and beacon events. TrackingSequenzen defines the
' sequence table and builds the point table and a TrackingSpuren store, which each nested
' TrackingSequenz reaches through its parent. A sequence fills its point list lazily: from one
' packed binary record in TrackingSpuren when it is closed, otherwise from single point rows keyed
' by its hex short id. Splitting and merging move point rows between sequences with SQL updates.
' Recalculation and reset are requested from an HTTP service.
Namespace Buchen
Public Class TrackingSequenzen
    Inherits DatenMaster
    Public Property SequenzListe As New ObservableDictionary(Of Guid, TrackingSequenz)

    Public Property TrackingPunktTabelle As Datenbank.Tabelle

    Public Property TrackingSpuren As TrackingSpuren


    ''' <summary>
    ''' True only while the base Init runs, and False again once it returns.
    ''' </summary>
    Private IstIntit As Boolean

    Public Sub New(ByVal Datenmodel As Daten)
        MyBase.New(Datenmodel)
        HauptKlasse = True

        ' Matches the name of the SequenzListe property above.
        Variablenname = "SequenzListe"

        MyType = GetType(TrackingSequenz)

        _datenArt = Stuff.KeyFunktionen.UUIDArt.TrackingSequenz

        ' Sammelbuchung and Device hold UUIDs that point at the Id of bookings and terminals; the
        ' remaining columns map onto the TrackingSequenz properties of the same name.
        Tabelle = New Datenbank.Tabelle(Me, "TrackingSequenz",
                                        "", New Dictionary(Of String, Spalte) From
                                            {
                                                   {"Id", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.TrackingSequenz)},
                                                   {"Sammelbuchung", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Sammelbuchung, "Id")},
                                                   {"Device", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Terminal, "Id")},
                                                   {"ZeitZuteilung", New Spalte("", Datenbank.DatenArt.INT)},
                                                   {"ManuelleZeit", New Spalte("", Datenbank.DatenArt.DOUBLE_)},
            {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
            {"abgeschlossen", New Spalte("", Datenbank.DatenArt.BOOL)},
            {"Beginn", New Spalte("", Datenbank.DatenArt.DATETIME)},
            {"Ende", New Spalte("", Datenbank.DatenArt.DATETIME)},
            {"hoffahrt", New Spalte("", Datenbank.DatenArt.BOOL)}
        }, False, Nothing)

        ' Built here, together with the spur store below, so that every TrackingSequenz can reach
        ' both tables by casting its parent to this class.
        TrackingPunktTabelle = TrackingPunkt.createTabelle(Datenmodel)

        TrackingSpuren = New TrackingSpuren(Datenmodel)
        TrackingSpuren.InitServer()

    End Sub


    Public Overrides Function Init() As Boolean
        IstIntit = True
        Dim temp = MyBase.Init
        IstIntit = False
        Return temp
    End Function

    ''' <summary>
    ''' Links the loaded booking back to its sequence so each side can reach the other, then hands
    ''' the element on to the base handling.
    ''' </summary>
    Protected Overrides Function ElementIsCreated(ByVal o2 As Object, ByVal row As DataRow) As Object
        Dim Sequenz As TrackingSequenz = o2

        If Not Sequenz.Sammelbuchung Is Nothing Then Sequenz.Sammelbuchung.TrackingSequenz = Sequenz

        Return MyBase.ElementIsCreated(Sequenz, row)

    End Function


    Public ReadOnly Property LeerADSammelbuchung As Sammelbuchung
        Get
            ' Looks up a booking with a fixed id made from the TrackingSequenz UUID kind and the
            ' value 1, so every call and every client finds the same record.
            Dim Sammelbuchung As Sammelbuchung = Datenmodel.Buchungen.Sammelbuchungen(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.TrackingSequenz, 1, Nothing).Value)
            If Sammelbuchung Is Nothing Then
                Sammelbuchung = New Sammelbuchung(Datenmodel.Buchungen.Sammelbuchungen)
                ' The generated id is overwritten on the next line with the fixed id, which is
                ' what the lookup above searches for.
                Sammelbuchung.CreateNewId()
                Sammelbuchung.Id = Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.TrackingSequenz, 1, Nothing)
                Sammelbuchung.Status = BuchungsStatus.VorschlagAutodoku
                Sammelbuchung.geloescht = True ' wird damit auch nicht in AD Buchung angezeigt
                Sammelbuchung.Name = "Leer AD-Buchung"
                Sammelbuchung.BuchungsHerkunft = Buchungsherkuenfte.Autodokumentation
                ' Saved at once, so later reads of this property find the record and skip this
                ' block.
                Sammelbuchung.Speichern(True, True)
            End If
            Return Sammelbuchung
        End Get
    End Property

    ''' <summary>
    ''' One tracking session of one device, with its assigned booking, time range and a lazily
    ''' loaded list of points.
    ''' </summary>
    Public Class TrackingSequenz
        Inherits DatenElemetMaster


        Public Sub New(ByVal P As DatenMaster)
            parent = P
        End Sub

        ''' <summary>
        ''' Only works while parent is a TrackingSequenzen; the cast fails for any other parent.
        ''' </summary>
        ReadOnly Property TrackingPunktTabelle As Datenbank.Tabelle
            Get
                Return CType(parent, TrackingSequenzen).TrackingPunktTabelle
            End Get
        End Property

        Public Property Device As GrundDaten.Terminals.Terminal

        Public Property ZeitZuteilung As ZeitZuteilungAutodokumentation

        ''' <summary>
        ''' Adds Dauer times Einsatzflaeche over the displayed assignments, using the implicit
        ''' function result that starts at 0; for example, displayed entries with 2 and 3 and with 1
        ''' and 4 give 10. Sammelbuchung must be set.
        ''' </summary>
        Function SchlagNettoZeit() As Double
            For Each zuordnung In Sammelbuchung.Zuordnungen
                If zuordnung.Anzeigen Then
                    SchlagNettoZeit += zuordnung.Dauer * zuordnung.Einsatzflaeche
                End If
            Next
        End Function

        ''' <summary>
        ''' Same walk as SchlagNettoZeit, but adds only the area, so two displayed entries of 3 and
        ''' 4 give 7.
        ''' </summary>
        Function BuchungsFlaeche() As Double
            For Each zuordnung In Sammelbuchung.Zuordnungen
                If zuordnung.Anzeigen Then
                    BuchungsFlaeche += zuordnung.Einsatzflaeche
                End If
            Next
        End Function

        Public Property Beginn As Date?

        Public Property ManuelleZeit As Double
        Public Property abgeschlossen As Boolean
        Public Property hoffahrt As Boolean = False


        Public Property Ende As Date?

        Public Sub RefreshEnde()
            ' Checks the backing field rather than PunktListe, so this never starts a database
            ' read; an unloaded or empty list clears Ende.
            If Not _PunktListe Is Nothing AndAlso _PunktListe.Count > 0 Then
                Ende = Stuff.timestampToDateTime(PunktListe.Max(Function(P As TrackingPunkt) P.Zeitpunkt))
            Else
                Ende = Nothing
            End If

        End Sub

        ''' <summary>
        ''' Formats the minutes between Beginn and Ende as hours:minutes, so 08:10 to 10:05 gives
        ''' 115 minutes, which is "1:55". An open sequence shows "andauernd" even when both times
        ''' are set.
        ''' </summary>
        Public ReadOnly Property Dauer As String
            Get
                If Ende.HasValue AndAlso Beginn.HasValue AndAlso abgeschlossen Then
                    Dim minute As Long
                    minute = DateDiff(DateInterval.Minute, Beginn.Value, Ende.Value)
                    Dim stunde = minute \ 60
                    minute = minute Mod 60
                    Return String.Format("{0}:{1:00}", stunde, minute)
                Else
                    Return "andauernd"
                End If
            End Get
        End Property

        ''' <summary>
        ''' Drops the cache, then reads PunktListe so that readPunkte runs before Ende is recomputed
        ''' from the fresh points.
        ''' </summary>
        Public Sub ResetPunktliste()
            _PunktListe = Nothing
            Dim temp = PunktListe
            RefreshEnde()
        End Sub


        ''' <summary>
        ''' Nothing means not loaded yet; an empty list means loaded with no points.
        ''' </summary>
        Protected Friend _PunktListe As List(Of TrackingPunkt)

        Public tempTrackingData As New List(Of TrackingData)
        Public tempTrackingCount As Integer = 0

        ''' <summary>
        ''' True only when the points came from single point rows. TrackingSpurSpeichern writes
        ''' nothing otherwise, so a list that was read from the packed record is never written back.
        ''' </summary>
        Private AusPunkte As Boolean

        Public ReadOnly Property PunktListe As List(Of TrackingPunkt)
            Get
                If _PunktListe Is Nothing Then readPunkte()
                Return _PunktListe
            End Get
        End Property

        Public ReadOnly Property Geprueft As Boolean
            Get
                Return Not Sammelbuchung Is Nothing
            End Get
        End Property

        Public Property Sammelbuchung As Sammelbuchung

        ''' <summary>
        ''' Replaces the cache without reading the database and leaves AusPunkte unchanged.
        ''' </summary>
        Protected Friend Sub SetPunktListe(ByVal Pliste As List(Of TrackingPunkt))
            _PunktListe = Pliste
        End Sub


        Public Sub readPunkte()
            ' Starts with an empty list, so a failed query leaves the sequence loaded but without
            ' points.
            _PunktListe = New List(Of TrackingPunkt)
            AusPunkte = False

            ' A closed sequence is first looked for in the packed spur table; the point rows are
            ' read only when no spur record exists.
            If abgeschlossen Then
                Dim tempabg = Datenmodel.Query(New Datenbank.Query("SELECT * FROM " & CType(parent, TrackingSequenzen).TrackingSpuren.Tabelle.Name & " WHERE (Id='" & Id.ToString & "')", parent.Tabelle.DatenbankArt, Nothing, False), False, True)
                If tempabg IsNot Nothing AndAlso tempabg.Rows.Count > 0 Then
                    Dim row = tempabg.Rows(0)

                    ' The positions blob holds 12 bytes per point: Lat, Lng and Zeitpunkt as
                    ' 32-bit integers in BitConverter byte order, so a 24-byte blob yields two
                    ' points.
                    Dim Daten As Byte() = Stuff.getDBItem(row, "Positionen", parent.Tabelle, Datenbank.DatenArt.MEDIUMBLOB)
                    Dim i = 0
                    Dim p As TrackingPunkt
                    While i < Daten.Length - 1
                        p = New TrackingPunkt
                        p.Lat = BitConverter.ToInt32(Daten, i)
                        i = i + 4
                        p.Lng = BitConverter.ToInt32(Daten, i)
                        i = i + 4
                        p.Zeitpunkt = BitConverter.ToInt32(Daten, i)
                        i = i + 4

                        _PunktListe.Add(p)

                    End While

                    Dim beaconListe As New List(Of BeaconZuordnungen.BeaconZuordnung)
                    ' Each beacon entry takes 16 bytes: a 12-character ASCII name padded with
                    ' spaces, followed by a 32-bit timestamp.
                    Dim DatenBeacon As Byte() = Stuff.getDBItem(row, "beaconZuordnungen", parent.Tabelle, Datenbank.DatenArt.MEDIUMBLOB)
                    Dim i2 = 0
                    Do While i2 < DatenBeacon.Length - 1
                        Dim be As New BeaconZuordnungen.BeaconZuordnung(Datenmodel.Buchungen.BeaconZuordnungen)
                        ' Every read gives the assignments new ids, so reading the same spur twice
                        ' produces distinct objects.
                        be.Id = Guid.NewGuid
                        be.Sequenz = Me
                        be.Beacon = Text.Encoding.ASCII.GetString(DatenBeacon, i2, 12).TrimEnd(" "c)
                        i2 += 12
                        be.Zeitpunkt = BitConverter.ToInt32(DatenBeacon, i2)
                        i2 += 4
                        beaconListe.Add(be)
                        ' Added to the map only when a map object exists.
                        If Datenmodel.Buchungen.BeaconZuordnungen?.MapObject IsNot Nothing Then Datenmodel.Buchungen.BeaconZuordnungen.addToMap(be)
                    Loop


                    ' Returns with AusPunkte still False, marking the list as coming from the
                    ' packed record.
                    Exit Sub
                End If
            End If

            ' The point rows are matched on the hex form of ShortId.
            Dim tempTab = Datenmodel.Query(New Datenbank.Query("SELECT * FROM " & TrackingPunktTabelle.Name & " WHERE (Sequenz=0x" & ShortId & ")", TrackingPunktTabelle.DatenbankArt, Nothing, False), False, False)
            If tempTab Is Nothing Then Exit Sub
            For i = 0 To tempTab.Rows.Count - 1
                _PunktListe.Add(New TrackingPunkt(tempTab.Rows(i), Id))
            Next
            AusPunkte = True
            Print.LogTracking($"Read {TrackingPunktTabelle.Name} {tempTab.Rows.Count} Datensätze")
        End Sub

        Public Sub clearPunkte()
            _PunktListe?.Clear()
        End Sub

        Public Sub ResetZeiten()
            _PunktListe = Nothing
            If PunktListe.Count > 0 Then Beginn = Stuff.timestampToDateTime(PunktListe.Min(Function(P As TrackingPunkt) P.Zeitpunkt))
            RefreshEnde()
        End Sub

        ''' <summary>
        ''' Reading PunktListe first makes sure AusPunkte reflects where the points were loaded from
        ''' before it is checked.
        ''' </summary>
        Function TrackingSpurSpeichern() As Integer
            Dim Pliste As List(Of TrackingPunkt) = Me.PunktListe
            If Not AusPunkte Then Return 0

            Dim daten As New List(Of Byte)

            ' Writes the same 12-byte layout that readPunkte decodes.
            For Each p In Pliste
                daten.AddRange(BitConverter.GetBytes(p.Lat))
                daten.AddRange(BitConverter.GetBytes(p.Lng))
                daten.AddRange(BitConverter.GetBytes(p.Zeitpunkt))
            Next

            Dim beaconDaten As New List(Of Byte)
            ' Collects the beacon assignments of this sequence from the shared list of all
            ' assignments; a name longer than 12 characters would break the 16-byte entry size
            ' that readPunkte expects.
            For Each be In Datenmodel.Buchungen.BeaconZuordnungen.BeaconZuordnungListe.Values
                If be.Sequenz.Id = Id Then
                    beaconDaten.AddRange(Text.Encoding.ASCII.GetBytes(be.Beacon.PadRight(12, " "c)))
                    beaconDaten.AddRange(BitConverter.GetBytes(be.Zeitpunkt))
                End If
            Next

            Dim sp As New TrackingSpur(CType(parent, TrackingSequenzen).TrackingSpuren)
            sp.Id = Id
            sp.Positionen = daten.ToArray
            sp.beaconZuordnungen = beaconDaten.ToArray

            ' Returns the number of points packed, or 0 when nothing was written.
            Datenmodel.Query(sp.InsertQuery, True, False)

            Return Pliste.Count
        End Function


        Private _ShortId As String

        Friend ReadOnly Property ShortId As String
            Get
                ' Computed once from Id and then reused for every point query.
                If String.IsNullOrWhiteSpace(_ShortId) Then _ShortId = Stuff.KeyFunktionen.GetShortUUIDFromUUID(Id)
                Return _ShortId
            End Get
        End Property


        Public Sub PunkteSpeichernInsert(Optional ByVal AbZeitpunkt As Integer = 0)
            Dim Qlist As New List(Of Datenbank.Query)

            For Each p In PunktListe
                ' With AbZeitpunkt 0 every point is inserted; with 1000, a point at 1000 is
                ' skipped and one at 1001 is inserted.
                If AbZeitpunkt = 0 OrElse p.Zeitpunkt > AbZeitpunkt Then
                    Qlist.Add(p.InsertQuery(ShortId, TrackingPunktTabelle))
                End If
            Next

            ' All inserts go to the database as one batch.
            Datenmodel.Query(Qlist, True, False)
        End Sub

        ''' <summary>
        ''' punkte der alten Sequenze werden der neuen zugeordnet ab dem endzeitpunkt von this.beginn
        ''' </summary>
        ''' <param name="alteSequenz"></param>
        Public Sub PunkteSpeichernTeilenNach(ByVal alteSequenz As TrackingSequenz)
            ' Beginn must have a value. Only the database rows move; the in-memory lists of both
            ' sequences stay as they are.
            Datenmodel.Query(New Datenbank.Query("UPDATE " & TrackingPunktTabelle.Name & " SET Sequenz=0x" & ShortId & " WHERE (Sequenz=0x" & alteSequenz.ShortId & " AND Zeitpunkt>=" & Stuff.DateTimeToTimestamp(Beginn.Value) & ")", TrackingPunktTabelle.DatenbankArt, Nothing, False), True, False)
        End Sub

        Public Sub PunkteSpeichernTeilenVor(ByVal alteSequenz As TrackingSequenz, Optional ByVal nurQuery As Boolean = True)
            ' Ende must have a value. Points with a timestamp equal to Ende count as part of this
            ' earlier sequence.
            Dim EndeTimestamp As Integer = Stuff.DateTimeToTimestamp(Ende.Value)
            ' With the default nurQuery True, only the database is changed. Otherwise points up to
            ' Ende move into this list and the later ones stay in the old sequence.
            If Not nurQuery Then
                Dim temp As New List(Of TrackingPunkt)
                For Each p In alteSequenz.PunktListe
                    If p.Zeitpunkt <= EndeTimestamp Then
                        PunktListe.Add(p)
                    Else
                        temp.Add(p)
                    End If
                Next
                alteSequenz.PunktListe.Clear()
                alteSequenz.PunktListe.AddRange(temp)
            End If

            ' A closed sequence is packed into the spur table, and the old sequence's point and
            ' beacon rows up to Ende are deleted rather than reassigned.
            If abgeschlossen Then
                TrackingSpurSpeichern()
                Dim qist As New List(Of Datenbank.Query)
                qist.Add(New Datenbank.Query(String.Format("DELETE FROM {0} WHERE Sequenz=0x{1} AND Zeitpunkt<={2}", TrackingPunktTabelle.Name, alteSequenz.ShortId, EndeTimestamp), TrackingPunktTabelle.DatenbankArt, Nothing, False))

                qist.Add(New Datenbank.Query(String.Format("DELETE FROM {0} WHERE Sequenz='{1}' AND Zeitpunkt<={2}", Datenmodel.Buchungen.BeaconZuordnungen?.Tabelle.Name, alteSequenz.ShortId, EndeTimestamp), CType(Datenmodel.Buchungen.BeaconZuordnungen?.Tabelle.DatenbankArt, Datenbank.DatenbankArt), Nothing, False))

                Datenmodel.Query(qist, True, False)
            Else
                ' An open sequence takes over the old sequence's point rows up to Ende.
                Datenmodel.Query(New Datenbank.Query(String.Format("UPDATE {0} SET Sequenz=0x{1} WHERE Sequenz=0x{2} AND Zeitpunkt<={3}", TrackingPunktTabelle.Name, ShortId, alteSequenz.ShortId, EndeTimestamp), TrackingPunktTabelle.DatenbankArt, Nothing, False), True, False)
                ' keine Beaconzuordnungen vorhanden
            End If
        End Sub

        Public Sub PunkteSpeichernZusammenfuegen(ByVal alteSequenz As TrackingSequenz)
            ' Moves every point row of the old sequence to this one; the in-memory lists are not
            ' touched.
            Datenmodel.Query(New Datenbank.Query("UPDATE " & TrackingPunktTabelle.Name & " SET Sequenz=0x" & ShortId & " WHERE (Sequenz=0x" & alteSequenz.ShortId & ")", TrackingPunktTabelle.DatenbankArt, Nothing, False), True, False)
        End Sub

        ''' <summary>
        ''' A span of one field record with Integer bounds and an optional machine combination;
        ''' ToString writes "null" for missing parts for logging.
        ''' </summary>
        Public Class TrackingData
            Public Property schlagSatz As GrundDaten.SchlagSatzMaster
            Public Property start As Integer
            Public Property ende As Integer

            Public Property maschinenKombination As GrundDaten.MaschinenKombinationen.MaschinenKombi
            Public Property dauer As Integer = 0
            Public Sub New(ByVal schlag As GrundDaten.SchlagSatzMaster, ByVal start As Integer, ByVal ende As Integer)
                schlagSatz = schlag
                Me.start = start
                Me.ende = ende
            End Sub
            Public Overrides Function ToString() As String
                Return $"Schlag: {If(schlagSatz Is Nothing, "null", schlagSatz?.Name)}, Hof: {If(schlagSatz?.IstHofstelle() OrElse False, "true", "false")}, Maschine: {If(maschinenKombination Is Nothing, "null", maschinenKombination?.Name)}, Start: {start}, Ende: {ende}"
            End Function
        End Class
    End Class
    ''' <summary>
    ''' Blocks until the Tracking/Neuberechnung service answers; any status other than ok is logged
    ''' as an error and returns False.
    ''' </summary>
    Public Function SequenzAuswerten(ByVal Id As Guid, Optional ByVal Abschliessen As Boolean = False) As Boolean
        Dim parameter As New Dictionary(Of String, String) From {
            {"trackingId", Id.ToString},
            {"abschliessen", Abschliessen.ToString}
        }
        Dim temp As Stuff.HttpResult = Stuff.getHttp("Tracking/Neuberechnung", parameter, True, Nothing)
        If temp.status = Stuff.HttpStatus.ok Then
            Return True
        Else
            Print.Fehler(temp.status.ToString)
            Return False
        End If
    End Function

    Public Function SequenzReset(ByVal Id As Guid, Optional ByVal Abschliessen As Boolean = False) As Boolean
        Dim parameter As New Dictionary(Of String, String) From {
            {"trackingId", Id.ToString},
            {"abschliessen", Abschliessen.ToString}
        }
        ' The async request is waited on through Result, so the caller blocks just as in
        ' SequenzAuswerten.
        Dim temp = Stuff.getHttpAsync("Tracking/Reset", parameter, True, Nothing)
        If temp.Result.status = Stuff.HttpStatus.ok Then
            Return True
        Else
            Print.Fehler(temp.Result.status.ToString)
            Return False
        End If
    End Function

    Public Sub SequenzenPruefen()
        Dim Anz = 0
        ' Groups the open sequences by device; every open sequence needs a Device, since a
        ' Dictionary rejects a Nothing key.
        Dim Parrallelle As New Dictionary(Of GrundDaten.Terminals.Terminal, List(Of TrackingSequenz))
        For Each Sequenz In SequenzListe.Values
            If Sequenz.abgeschlossen Then Continue For
            Anz += 1
            If Not Parrallelle.ContainsKey(Sequenz.Device) Then Parrallelle(Sequenz.Device) = New List(Of TrackingSequenz)


            Parrallelle(Sequenz.Device).Add(Sequenz)
        Next
        For Each ptair In Parrallelle
            ' Only devices with more than one open sequence are recalculated. For example, two
            ' open sequences on device A and one on device B start two tasks and count 3.
            If ptair.Value.Count > 1 Then ' doppelte Sequnenzen werden einmal überschrieben
                For Each s In ptair.Value
                    ' The tasks are started but never awaited, so the log lines below can be
                    ' written before any recalculation has finished.
                    Task.Run(Sub() SequenzAuswerten(s.Id.Value, False))
                Next
            End If
        Next
        If Datenmodel.LogErweitert Then Datenmodel.OnPrint($"Datenmodel -> Trackingsequenz -> SequenzPruefen fertig", Daten.MsgTyps.LogLokal)
        Print.Log($"{Anz} nicht abgeschlossene Trackingsequenzen geprüft", Nothing)
    End Sub

End Class

End Namespace
