' Brings the local plant-protection data up to date from the server database. It compares a stored
' data date with the server's date, then loads the changed records: agents, their indications and
' active-substance contents, manufacturer contacts, active substances, crop assignments and
' conditions. Each server row becomes a model object, and its save queries are added to the shared
' querys list. UpdateStarten chooses a full check (ErstesUpdate) or an incremental pass
' (PSUpdate); both fill PSMittelIDs and end in UpdateAusfuehren, which loads the data in
' dependency order and runs the queue through Speichern in chunks of 5000. The fields are never
' cleared in the shown code, so their content grows over the life of an instance.
Imports System.Text
Imports Datenmodel
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.PSWirkstoffGehalte
Imports Datenmodel.Stuff

Namespace Pflanzenschutz
    Public Class PSautoUpdate
        Inherits ViewModelMaster

        ''' <summary>
        ''' Data date taken from the settings at the start of UpdateStarten; only server agents with
        ''' a newer Version count as changed.
        ''' </summary>
        Dim LokalerDatenstand As Date
        ''' <summary>
        ''' Maps the Id of every changed server agent to its PSNummer; only the keys decide which
        ''' agents are reloaded.
        ''' </summary>
        Dim IdListe As New Dictionary(Of Guid, String)
        ''' <summary>
        ''' Agent ids to reload, filled by PSUpdate or ErstesUpdate and turned into one OR filter by
        ''' UpdateAusfuehren.
        ''' </summary>
        Dim PSMittelIDs As New List(Of Guid)

        ''' <summary>
        ''' Start and ZwischenZeit only feed Debug output; ZwischenZeit is reset after each step, so
        ''' every log line shows the step time and the running total.
        ''' </summary>
        Dim Start As Date
        Dim ZwischenZeit As Date
        ''' <summary>
        ''' Save queries collected by every step; Speichern sends them and UpdateStartenAsync
        ''' reports their number.
        ''' </summary>
        Dim querys As New List(Of Datenbank.Query)

        ''' <summary>
        ''' Running row counts summed over all batches, used only in debug output.
        ''' </summary>
        Dim GesamtAuflagen As Integer
        Dim GesamtKZO As Integer

        ''' <summary>
        ''' Returns Nothing when the query yields no table, which makes UpdateStarten skip the
        ''' update branch.
        ''' </summary>
        Private Function ReadServerDatenstand() As Date?
            Dim sSQL = "SELECT Wert FROM PSMittel.settings where Id='aaaaaaaa-aaaa-aaaa-0041-000000001028'"
            Dim dt = DModell.Query(New Datenbank.Query(sSQL, Datenbank.DatenbankArt.Server), False, False)
            If dt IsNot Nothing Then

                ' Only the first column of the first row is read, and it must convert with CDate.
                Return CDate(dt.Rows(0)(0))
            End If
        End Function

        ''' <summary>
        ''' The update runs only if the server date is newer; otherwise the one-time indication
        ''' recalls run. Always returns True.
        ''' </summary>
        Public Function UpdateStarten(AltdatenPflegen As Boolean) As Boolean
            Start = Now

            LokalerDatenstand = DModell.AktuelleSettings.PSDatenStand
            Dim ServerDS = ReadServerDatenstand()
            'nur wenn der Datenstand auf dem SErver neuer ist als der Lokale
            If ServerDS IsNot Nothing AndAlso ServerDS > LokalerDatenstand Then
                ' The local date is formatted as a four-digit year, month, day and 24-hour time
                ' with seconds, so the server compares Version against a timestamp string.
                Dim sSQL = "SELECT Id, PSNummer FROM PSMittel.psmittel where Version > '" & LokalerDatenstand.ToString("yyyy-MM-dd HH:mm:ss") & "'"
                Dim dt = DModell.Query(New Datenbank.Query(sSQL, Datenbank.DatenbankArt.Server), False, False)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each row In dt.Rows
                        ' Assigning by key overwrites, so a repeated Id keeps the last PSNummer
                        ' instead of throwing as Add would.
                        IdListe(Guid.Parse(row("id"))) = row("PSNummer")
                    Next
                End If

                ' With AltdatenPflegen, every local agent from the official list is checked;
                ' without it, only changed agents that already exist locally are refreshed.
                If AltdatenPflegen Then
                    ' ErstesUpdate reads DModell.PSServerDaten.DatenStand, so this object must
                    ' exist before the call.
                    If DModell.PSServerDaten Is Nothing Then DModell.PSServerDaten = New PSServerdaten
                    'hier Alle Datensätze abprüfen

                    ErstesUpdate()
                Else
                    ' The outer condition already ensures ServerDS is later, so PSUpdate runs
                    ' whenever this branch is reached.
                    If LokalerDatenstand < ServerDS Then

                        PSUpdate()
                    End If

                End If

                ' The new date is stored only after the update path has finished its Speichern
                ' call; an exception before this point keeps the old date, so the next run covers
                ' the same range again.
                DModell.AktuelleSettings.PSDatenStand = ServerDS.Value
                DModell.AktuelleSettings.Speichern(True)
            Else
                ' Runs while PsIndiUpdated is False; IndikationReCall sets the flag, so these
                ' recalls happen once per settings state.
                If DModell.AktuelleSettings.PsIndiUpdated = False Then
                    IndikationReCall()
                    IndikationReCallEPPO()
                End If
            End If
            Return True

        End Function

        ''' <summary>
        ''' The result is the number of queries queued during the run.
        ''' </summary>
        Public Async Function UpdateStartenAsync(Altdatenpflegen As Boolean) As Task(Of Integer)
            ' The await covers all synchronous work, including Speichern, so the count is read
            ' after everything has run.
            Await Task.Run(Function() UpdateStarten(Altdatenpflegen))
            Return querys.Count
        End Function

        Private Sub PSUpdate()

            ' Changed server agents that are unknown locally are skipped, so this path never
            ' creates new agents.
            For Each id In IdListe.Keys
                If DModell.Betriebsmittel.Pflanzenschutzmittel.PSListe.ContainsKey(id) Then
                    PSMittelIDs.Add(id)
                End If

            Next
            UpdateAusfuehren()



        End Sub

        Private Sub ErstesUpdate()


            ' Only agents flagged AusPSMListe are examined; all other agents stay untouched.
            For Each PSmittel In DModell.Betriebsmittel.Pflanzenschutzmittel.PSListe.Values


                If PSmittel.AusPSMListe Then


                    ' An agent in the change list is reloaded through UpdateAusfuehren.
                    If IdListe.ContainsKey(PSmittel.Id) Then
                        PSMittelIDs.Add(PSmittel.Id)
                    Else


                        ' An agent missing from the change list that has no end status gets
                        ' element 7 of the end-status data, is marked deleted and stamped with the
                        ' server data date; agents that already have an end status are left alone.
                        If PSmittel.PSMEndeStatus Is Nothing Then
                            PSmittel.PSMEndeStatus = DModell.Stammdaten.PSMEndeStatus.GetElement(7)
                            PSmittel.geloescht = True
                            PSmittel.Datenstand = DModell.PSServerDaten.DatenStand
                            querys.AddRange(PSmittel.Speichern(False))
                        End If

                    End If

                End If
            Next
            UpdateAusfuehren()

            Debug.WriteLine($"PS Update  { (Now - Start).TotalMilliseconds / 1000} s")

        End Sub

        ''' <summary>
        ''' Builds one id filter and reuses it, with the column name replaced, for agents,
        ''' indications, contents and agent-level conditions. Manufacturers and substances are
        ''' written before the agents and contents that refer to them are queued, and indication ids
        ''' are gathered before crop assignments are read.
        ''' </summary>
        Public Sub UpdateAusfuehren()

            Dim query As New StringBuilder()
            Dim irst As Boolean
            Dim i As Integer
            For Each Id In PSMittelIDs
                i += 1
                ' irst is False only for the first id, so " OR " appears only between terms: two
                ' ids give "Id = 'x' OR Id = 'y'".
                If irst Then query.Append(" OR ")
                query.Append($"Id = '{Id}'")
                irst = True
            Next

            ' Without ids there is nothing to load, and the WHERE clause would be empty. Queries
            ' already queued by ErstesUpdate are still saved.
            If query.Length = 0 Then
                Speichern()
                Return
            End If
            ' This local list hides the field of the same name and collects indication ids for
            ' KulturZOnachpflegen.
            Dim IdListe As New List(Of String)

            Dim sWhere = query.ToString()

            Dim dtPS = DModell.Query(New Datenbank.Query($"SELECT * FROM PSMittel.psmittel WHERE ({ sWhere})", Datenbank.DatenbankArt.Server), False, False)
            Debug.WriteLine($"Datenabruf für {i} -> {( Now - Start).TotalMilliseconds / 1000} s")
            ZwischenZeit = Now
            Dim Hersteller As New List(Of String)
            If dtPS IsNot Nothing AndAlso dtPS.Rows.Count > 0 Then

                For Each RowPS In dtPS.Rows
                    ' Collects distinct non-null manufacturer values; HerstellerEinpfelgen writes
                    ' their contacts right away, while the agent queries below wait in querys.
                    If Not IsDBNull(RowPS("Hersteller")) AndAlso Not Hersteller.Contains(RowPS("Hersteller")) Then Hersteller.Add(RowPS("Hersteller"))
                Next

                HerstellerEinpfelgen(Hersteller)

                For Each row In dtPS.Rows

                    ' The new object is filled from the server row and replaces the local one when
                    ' saved.
                    Dim psmNEU = CType(DModell.Betriebsmittel.Pflanzenschutzmittel.createFromDataRow(New PsMittel(DModell.Betriebsmittel.Pflanzenschutzmittel), row), PsMittel)


                    ' User-maintained fields (dosing and price units, price, deleted flag) come
                    ' from the local agent, so the server row does not overwrite them; psAlt
                    ' exists because every id came from PSListe.
                    Dim psAlt As PsMittel = DModell.Betriebsmittel.Pflanzenschutzmittel.GetElement(psmNEU.Id)
                    psmNEU.SetClone()
                    psmNEU.DosierEH = psAlt.DosierEH
                    psmNEU.PreisEH = psAlt.PreisEH
                    psmNEU.Preis = psAlt.Preis
                    psmNEU.geloescht = psAlt.geloescht
                    ' A copper content listed in KupferGehalte takes priority over the server
                    ' value.
                    If DModell.KupferGehalte.KupferMittel.ContainsKey(psmNEU.Id) Then
                        psmNEU.CuGehalt = DModell.KupferGehalte.KupferMittel(psmNEU.Id).Reinkupfer
                    End If

                    ' The returned queries are only queued here; they run in the Speichern call at
                    ' the end.
                    querys.AddRange(psmNEU.Speichern(False, True))
                Next
            End If
            Debug.WriteLine($"Daten aufberiten für {i} PSMittel -> {( Now - ZwischenZeit).TotalMilliseconds / 1000} s Gesamt: {( Now - Start).TotalMilliseconds / 1000} s")
            ZwischenZeit = Now

            irst = False

            ' Turns every term into "PSmittel = '...'"; lower-case GUID text holds only hex digits
            ' and hyphens, so only the column names change.
            Dim sInWhere = query.ToString().Replace("Id", "PSmittel")
            dtPS = DModell.Query(New Datenbank.Query($"SELECT * FROM PSMittel.psindikation WHERE ({ sInWhere })", Datenbank.DatenbankArt.Server), False, False)
            Debug.WriteLine($"Daten Abrufen für Mittel {i} Indikationnen: {dtPS?.Rows.Count} -> {( Now - ZwischenZeit).TotalMilliseconds / 1000} s Gesamt: {( Now - Start).TotalMilliseconds / 1000} s")

            ZwischenZeit = Now

            If dtPS IsNot Nothing Then

                For Each rowIndi In dtPS.Rows

                    Dim Indi = CType(DModell.Betriebsmittel.PSIndikationen.createFromDataRow(New PsIndikation(DModell.Betriebsmittel.PSIndikationen), rowIndi), PsIndikation)

                    ' Same pattern as for the other record types: a known Id gets SetClone, an
                    ' unknown one gets Insert set.
                    If DModell.Betriebsmittel.PSIndikationen.IndikationsListe.ContainsKey(Indi.Id) Then
                        Indi.SetClone()
                    Else
                        Indi.Insert = True

                    End If
                    ' Removing the entry with the same Id before adding keeps one object per Id in
                    ' the agent's list, the freshly loaded one; Indi.PSmittel must be set.
                    Indi.PSmittel.Indikationen.Remove(Indi.PSmittel.Indikationen.FirstOrDefault(Function(X) X.Id = Indi.Id))
                    Indi.PSmittel.Indikationen.Add(Indi)
                    querys.AddRange(Indi.Speichern(False, True))
                    ' These ids drive the batched crop-assignment and condition loading further
                    ' down.
                    IdListe.Add(Indi.Id.ToString)
                Next

            End If
            Debug.WriteLine($"Daten aufberiten für {dtPS?.Rows.Count} Indikationen -> {( Now - ZwischenZeit).TotalMilliseconds / 1000} s Gesamt: {( Now - Start).TotalMilliseconds / 1000} s")
            ZwischenZeit = Now

            Dim PSm1 = DModell.Betriebsmittel.Pflanzenschutzmittel.GetElement(Guid.Parse("aaaaaaaa-aaaa-aaaa-0003-006895b00aaa"))

            Dim Wirkstoffe As New List(Of String)


            dtPS = DModell.Query(New Datenbank.Query($"SELECT * FROM PSMittel.pswirkstoffgehalte WHERE ({ sInWhere })", Datenbank.DatenbankArt.Server), False, False)
            Debug.WriteLine($"Daten Abrufen für Mittel {i} Wirkstoffgehalte: {dtPS?.Rows.Count} -> {( Now - ZwischenZeit).TotalMilliseconds / 1000} s Gesamt: {( Now - Start).TotalMilliseconds / 1000} s")

            ZwischenZeit = Now

            If dtPS IsNot Nothing Then
                For Each row In dtPS.Rows
                    ' Distinct substance values are written by WirkstoffeEinpflegen before the
                    ' content rows are built and queued.
                    If Not Wirkstoffe.Contains(row("Wirkstoff")) Then Wirkstoffe.Add(row("Wirkstoff"))
                Next

                WirkstoffeEinpflegen(Wirkstoffe)

                For Each rowGehalt In dtPS.Rows
                    Dim Gehalt = CType(DModell.Grunddaten.PSWirkstoffGehalte.createFromDataRow(New PSWirkstoffGehalt(DModell.Grunddaten.PSWirkstoffGehalte), rowGehalt), PSWirkstoffGehalt)
                    If DModell.Grunddaten.PSWirkstoffGehalte.GehaltsListe.ContainsKey(Gehalt.Id) Then
                        Gehalt.SetClone()
                    Else
                        Gehalt.Insert = True

                    End If
                    Gehalt.PSMittel.WirkstoffListe.Remove(Gehalt.PSMittel.WirkstoffListe.FirstOrDefault(Function(w) w.Id = Gehalt.Id))
                    Gehalt.PSMittel.WirkstoffListe.Add(Gehalt)
                    querys.AddRange(Gehalt.Speichern(False, True))
                Next
            End If
            Debug.WriteLine($"Daten aufberiten für {dtPS?.Rows.Count} Wirkstoffgehalte -> {( Now - ZwischenZeit).TotalMilliseconds / 1000} s Gesamt: {( Now - Start).TotalMilliseconds / 1000} s")
            ZwischenZeit = Now

            'hier Auflagen und Kulturzuordnungen einlesen
            Debug.WriteLine($"Es gibt {IdListe.Count}. Kulturzuordnungen und Auflagen Abrufen")
            ' Crop assignments and indication-level conditions are loaded per indication batch;
            ' agent-level conditions follow with the PSmittel filter.
            KulturZOnachpflegen(IdListe)
            ZwischenZeit = Now
            AuflagenEinpflegen(sInWhere)
            Debug.WriteLine($"Daten aufberiten für Auflagen der PSMittel -> {( Now - ZwischenZeit).TotalMilliseconds / 1000} s Gesamt: {( Now - Start).TotalMilliseconds / 1000} s")
            ZwischenZeit = Now


            'zwischenspeichern
            Debug.WriteLine($"bis Update  { (Now - Start).TotalMilliseconds / 1000} s")
            ' The queued queries run here, before UpdateStarten stores the new data date.
            Speichern()
        End Sub

        ''' <summary>
        ''' Sends the ids in batches of 100 terms. For 250 ids, batches go out at the 100th and
        ''' 200th id, and the remaining 50 go out after the loop. Each batch also fetches conditions
        ''' by turning "Indikation" into "PSIndikation" in the filter.
        ''' </summary>
        Private Sub KulturZOnachpflegen(Indis As List(Of String))
            Dim i As Integer = 0
            Dim irst As Boolean = False
            Dim sWhere As New StringBuilder
            For Each psm In Indis
                i += 1
                If irst Then sWhere.Append(" OR ")
                sWhere.Append($"Indikation = '{psm}'")
                irst = True
                ' After a batch is sent, the builder is cleared and irst reset, so the next batch
                ' starts without a leading " OR ".
                If i Mod 100 = 0 Then
                    KulturZOEinpfelgen(sWhere.ToString)
                    AuflagenEinpflegen(sWhere.ToString.Replace("Indikation", "PSIndikation"))
                    sWhere.Clear()
                    irst = False
                End If
            Next
            If sWhere.Length > 0 Then

                KulturZOEinpfelgen(sWhere.ToString)
                AuflagenEinpflegen(sWhere.ToString.Replace("Indikation", "PSIndikation"))
            End If

            Debug.WriteLine($"Daten aufberiten für Auflagen und Kulturzuordnungen -> {( Now - ZwischenZeit).TotalMilliseconds / 1000} s Gesamt: {( Now - Start).TotalMilliseconds / 1000} s")
        End Sub

        ''' <summary>
        ''' Loads name, ZeitpunktCODE and Aufwand for all server indications into dictionaries by
        ''' Id. It fills an empty ZeitpunktCODE or Name, overwrites Aufwand whenever it differs, and
        ''' queues a save only for indications that changed.
        ''' </summary>
        Public Sub IndikationReCall()
            Dim Start As Date = Now
            Dim wartezeit As New Dictionary(Of Guid, String)
            Dim Aufwände As New Dictionary(Of Guid, String)
            Dim Namen As New Dictionary(Of Guid, String)
            Dim dt = DModell.Query(New Datenbank.Query("SELECT Id, Name, ZeitpunktCODE, Aufwand FROM PSMittel.psindikation", Datenbank.DatenbankArt.Server), False, False)
            If dt IsNot Nothing Then
                Debug.WriteLine($"Abrufen  { (Now - Start).TotalMilliseconds / 1000} s")
                For Each row In dt.Rows
                    Dim id As Guid = Guid.Parse(row("Id"))
                    ' DBNull values are left out of the dictionaries, so the loop below never
                    ' copies them.
                    If Not IsDBNull(row("ZeitpunktCODE")) Then wartezeit(id) = row("ZeitpunktCODE")
                    If Not IsDBNull(row("Aufwand")) Then Aufwände(id) = row("Aufwand")
                    Namen(id) = row("Name")
                Next

            End If

            Debug.WriteLine($"Aufbereiten  { (Now - Start).TotalMilliseconds / 1000} s")

            Dim n As Integer
            For Each indi In DModell.Betriebsmittel.PSIndikationen.IndikationsListe.Values
                Dim Upd As Boolean = False
                If String.IsNullOrWhiteSpace(indi.ZeitpunktCODE) Then
                    If wartezeit.ContainsKey(indi.Id) Then
                        indi.ZeitpunktCODE = wartezeit(indi.Id)
                        Upd = True
                        n += 1
                    End If
                End If

                If Aufwände.ContainsKey(indi.Id) Then

                    ' The empty branch leaves Upd unchanged when the values already match.
                    If indi.Aufwand = Aufwände(indi.Id) Then
                    Else
                        indi.Aufwand = Aufwände(indi.Id)
                        Upd = True
                    End If
                End If
                If String.IsNullOrWhiteSpace(indi.Name) AndAlso Namen.ContainsKey(indi.Id) Then
                    indi.Name = Namen(indi.Id)
                    Upd = True
                End If


                If Upd Then
                    querys.AddRange(indi.Speichern(False))
                End If

            Next

            Debug.WriteLine($"Zuweisen  { (Now - Start).TotalMilliseconds / 1000} s")

            ' Only filled ZeitpunktCODE values raise n. Any queued change starts Speichern here.
            If querys.Count > 0 Then
                Speichern()
                Debug.WriteLine($"speichern   { (Now - Start).TotalMilliseconds / 1000} s")
            End If
            ' The flag is set even when the server query returned nothing, so the recall is not
            ' repeated.
            DModell.AktuelleSettings.PsIndiUpdated = True
            DModell.AktuelleSettings.Speichern()
        End Sub

        ''' <summary>
        ''' Only official-list indications without an EPPO code are considered; if there are none,
        ''' no server query is made. Otherwise matching codes from the server are copied and saved
        ''' with UpdateQuery.
        ''' </summary>
        Public Sub IndikationReCallEPPO()

            Dim NichtId As New List(Of Datenmodel.Betriebsmittel.PsIndikation)
            For Each Indi In DModell.Betriebsmittel.PSIndikationen.IndikationsListe.Values
                If Indi.AusPSMliste AndAlso String.IsNullOrWhiteSpace(Indi.EPPOcode) Then
                    NichtId.Add(Indi)
                End If

            Next
            Debug.WriteLine($"Indikationen ohne EPPO {NichtId.Count}")
            If NichtId.Count > 0 Then
                Dim dt = DModell.Query(New Datenbank.Query("SELECT Id, EPPOcode FROM PSMittel.psindikation", Datenbank.DatenbankArt.Server), False, False)
                If dt IsNot Nothing Then
                    Dim Dict As New Dictionary(Of Guid, String)

                    For Each row In dt.Rows

                        If Not IsDBNull(row("EPPOcode")) Then Dict(Guid.Parse(row("Id"))) = row("EPPOcode")

                    Next
                    For Each indi In NichtId
                        If Dict.ContainsKey(indi.Id) Then
                            indi.EPPOcode = Dict(indi.Id)
                            querys.Add(indi.UpdateQuery)
                        End If
                    Next

                    ' Speichern sends the whole shared queue, including queries from earlier
                    ' steps.
                    Speichern()
                End If
            End If

        End Sub


        ''' <summary>
        ''' Sends the queue in chunks of 5000. For 12000 queries, i takes the values 0, 5000 and
        ''' 10000, with counts 5000, 5000 and 2000; an empty queue sends nothing. The list keeps its
        ''' entries after sending.
        ''' </summary>
        Public Sub Speichern()
            For i = 0 To querys.Count - 1 Step 5000

                Dim count As Integer = If(i + 5000 < querys.Count, 5000, querys.Count - i)
                Dim aktlist = querys.GetRange(i, count)
                DModell.Query(aktlist, False)
                Debug.WriteLine(count & " " & Now)
            Next
            Debug.WriteLine($"Alle Daten sind gespeichert -> {( Now - ZwischenZeit).TotalMilliseconds / 1000} s Gesamt: {( Now - Start).TotalMilliseconds / 1000} s")
            ZwischenZeit = Now
        End Sub


        ''' <summary>
        ''' A condition belongs either to an agent or to an indication. A known entry is first
        ''' removed from both owners' lists, then added to the agent when the PSmittel column is
        ''' filled, and otherwise to the indication.
        ''' </summary>
        Private Sub AuflagenEinpflegen(sWhere As String)
            Dim dt = DModell.Query(New Datenbank.Query($"SELECT * FROM PSMittel.psauflagenzuordnung WHERE ({ sWhere })", Datenbank.DatenbankArt.Server), False, False)
            Debug.WriteLine($"Daten Auflagen abrufen -> {( Now - ZwischenZeit).TotalMilliseconds / 1000} s Gesamt: {( Now - Start).TotalMilliseconds / 1000} s")
            ZwischenZeit = Now
            If dt IsNot Nothing Then
                For Each row In dt.Rows
                    Dim Auflage = CType(DModell.Betriebsmittel.PSAuflagenZuordnungen.createFromDataRow(New PSAuflagenZuordnungen.PSAuflagenZuordnung(DModell.Betriebsmittel.PSAuflagenZuordnungen), row), PSAuflagenZuordnungen.PSAuflagenZuordnung)
                    If DModell.Betriebsmittel.PSAuflagenZuordnungen.AuflagenListe.ContainsKey(Auflage.Id) Then
                        Auflage.SetClone()
                        If Auflage.PSMittel IsNot Nothing Then Auflage.PSMittel.Auflagen.Remove(Auflage.PSMittel.Auflagen.FirstOrDefault(Function(x) x.Id = Auflage.Id))
                        If Auflage.PSIndikation IsNot Nothing Then Auflage.PSIndikation.Auflagen.Remove(Auflage.PSIndikation.Auflagen.FirstOrDefault(Function(x) x.Id = Auflage.Id))
                    Else
                        Auflage.Insert = True
                    End If

                    If Not IsDBNull(row("PSmittel")) Then
                        Auflage.PSMittel.Auflagen.Add(Auflage)
                    Else
                        Auflage.PSIndikation.Auflagen.Add(Auflage)
                    End If

                    querys.AddRange(Auflage.Speichern(False, True))
                Next
                ' Added only when the query returned a table.
                GesamtAuflagen += dt.Rows.Count

                Debug.WriteLine($"Daten aufbereiten für {dt.Rows.Count} Auflagen -> {( Now - ZwischenZeit).TotalMilliseconds / 1000} s Gesamt: {( Now - Start).TotalMilliseconds / 1000} s")
                Debug.WriteLine($"Gesamt Auflagen {GesamtAuflagen }")
                ZwischenZeit = Now
            End If
        End Sub


        ''' <summary>
        ''' Crop assignments always hang on their Indikation; the existing entry with the same Id is
        ''' replaced in its KulturListe, and the save queries join the shared queue.
        ''' </summary>
        Private Sub KulturZOEinpfelgen(sWhere As String)

            Dim dt = DModell.Query(New Datenbank.Query($"SELECT * FROM PSMittel.kulturzo WHERE ({ sWhere })", Datenbank.DatenbankArt.Server), False, False)
            Debug.WriteLine($"Daten KulturZO abrufen -> {( Now - ZwischenZeit).TotalMilliseconds / 1000} s Gesamt: {( Now - Start).TotalMilliseconds / 1000} s")

            If dt IsNot Nothing Then
                For Each row In dt.Rows
                    Dim KulturZO = CType(DModell.Betriebsmittel.KulturZuodrdnungen.createFromDataRow(New KulturZuOrdnungen.KulturZuOrdnung(DModell.Betriebsmittel.KulturZuodrdnungen), row), KulturZuOrdnungen.KulturZuOrdnung)
                    If DModell.Betriebsmittel.KulturZuodrdnungen.ZuordnungsListe.ContainsKey(KulturZO.Id) Then
                        KulturZO.SetClone()
                    Else

                        KulturZO.Insert = True
                    End If
                    KulturZO.Indikation.KulturListe.Remove(KulturZO.Indikation.KulturListe.FirstOrDefault(Function(x) x.Id = KulturZO.Id))
                    KulturZO.Indikation.KulturListe.Add(KulturZO)

                    querys.AddRange(KulturZO.Speichern(False, True))
                Next

                GesamtKZO += dt.Rows.Count
                Debug.WriteLine($"Daten aufbereiten für {dt.Rows.Count} Kulturzuordnungen -> {( Now - ZwischenZeit).TotalMilliseconds / 1000} s Gesamt: {( Now - Start).TotalMilliseconds / 1000} s")
                Debug.WriteLine($"Gesamt Auflagen {GesamtKZO }")
                ZwischenZeit = Now
            End If
        End Sub

        ''' <summary>
        ''' Loads the contact rows for the given manufacturer values and writes them at once through
        ''' their own query list, not through querys; an empty list does nothing.
        ''' </summary>
        Private Sub HerstellerEinpfelgen(liste As List(Of String))
            If liste.Count > 0 Then

                Dim querysk As New List(Of Datenbank.Query)

                Dim query As New StringBuilder()
                Dim irst As Boolean
                For Each Id In liste
                    If irst Then query.Append(" OR ")
                    query.Append($"Id = '{Id}'")
                    irst = True

                Next

                Dim dtkontakt = DModell.Query(New Datenbank.Query($"SELECT * FROM PSMittel.kontakt WHERE ({ query })", Datenbank.DatenbankArt.Server), False, False)
                If dtkontakt IsNot Nothing Then
                    For Each row In dtkontakt.Rows

                        Dim kontakt = DModell.Grunddaten.Kontakte.createFromDataRow(New Datenmodel.GrundDaten.Kontakte.Kontakt(DModell.Grunddaten.Kontakte), row)
                        If DModell.Grunddaten.Kontakte.KontaktListe.ContainsKey(kontakt.Id) Then
                            kontakt.SetClone()
                        Else
                            kontakt.Insert = True
                        End If
                        querysk.AddRange(kontakt.Speichern(False))
                    Next
                End If
                ' Runs before any agent query is sent, so the contacts are already stored when the
                ' agents are saved.
                DModell.Query(querysk, False, False)


            End If

        End Sub


        ''' <summary>
        ''' Works like HerstellerEinpfelgen for active substances: matching server rows are loaded
        ''' and written immediately, before the contents that refer to them are saved.
        ''' </summary>
        Private Sub WirkstoffeEinpflegen(liste As List(Of String))
            ' hier muss ich die  hinzufügen und die Namen haben

            ' die sapeichern in einem kofait abmsachen

            If liste.Count > 0 Then

                Dim querysw As New List(Of Datenbank.Query)

                Dim query As New StringBuilder()
                Dim irst As Boolean
                For Each Id In liste
                    If irst Then query.Append(" OR ")
                    query.Append($"Id = '{Id}'")
                    irst = True

                Next

                Dim dtPSwirkstoffe = DModell.Query(New Datenbank.Query($"SELECT * FROM PSMittel.pswirkstoffe WHERE ({ query })", Datenbank.DatenbankArt.Server), False, False)
                If dtPSwirkstoffe IsNot Nothing Then
                    For Each row In dtPSwirkstoffe.Rows
                        'PSWirkstoffe
                        Dim pswirk = CType(DModell.Grunddaten.PSWirkstoffe.createFromDataRow(New Datenmodel.GrundDaten.PSWirkstoffe.PSwirkstoff(DModell.Grunddaten.PSWirkstoffe), row), Datenmodel.GrundDaten.PSWirkstoffe.PSwirkstoff)
                        If DModell.Grunddaten.PSWirkstoffe.WirkstoffListe.ContainsKey(pswirk.Id) Then
                            pswirk.SetClone()
                        Else
                            pswirk.Insert = True
                        End If
                        querysw.AddRange(pswirk.Speichern(False, True))
                    Next
                End If


                DModell.Query(querysw, False, False)
            End If


        End Sub

        ''' <summary>
        ''' Repairs contents of official-list agents that have no substance. The substance id is
        ''' derived with KeyFunktionen.GetUUIDfromValue from the first four characters of the
        ''' content id (an id starting "1a2b" uses "1a2b"). Those substances are loaded first and
        ''' then linked, and the content saves run at once from a local list.
        ''' </summary>
        Public Sub WirkstoffeNachpflegen()
            Dim querys As New List(Of Datenbank.Query)
            Dim Gehalte = DModell.Grunddaten.PSWirkstoffGehalte.GehaltsListe.Values
            Dim Gahaltelist = Gehalte.Where(Function(wgh) wgh.Wirkstoff Is Nothing AndAlso wgh.PSMittel IsNot Nothing AndAlso wgh.PSMittel.AusPSMListe).ToList


            If Gahaltelist.Count > 0 Then
                Dim dict As New Dictionary(Of Guid, Guid)
                Dim WirkId As New List(Of String)
                For Each Gehalt In Gahaltelist
                    Dim id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.PSwirkstoff, Gehalt.Id.ToString.Substring(0, 4))
                    WirkId.Add(id.ToString)
                    ' Gehalt.Id is nullable, so .Value requires that every content in the list has
                    ' an Id.
                    dict(Gehalt.Id.Value) = id.Value

                Next

                WirkstoffeEinpflegen(WirkId)

                For Each KVP In dict
                    Dim Gehalt As PSWirkstoffGehalt = DModell.Grunddaten.PSWirkstoffGehalte.GetElement(KVP.Key)

                    Gehalt.Wirkstoff = DModell.Grunddaten.PSWirkstoffe.GetElement(KVP.Value)

                    querys.AddRange(Gehalt.Speichern(False, True))

                Next

                DModell.Query(querys, False)
            End If
        End Sub

        ''' <summary>
        ''' The task is not awaited, so the caller returns at once and any exception stays inside
        ''' the task.
        ''' </summary>
        Public Sub IndikationenRecall()
            Task.Run(Sub() IndikationenRecallAsync())
        End Sub

        ''' <summary>
        ''' Fetches the server indications of every official-list agent that has at least one
        ''' indication and inserts only those unknown locally, using a local query list. Crop
        ''' assignments and conditions for all local indications are then loaded and sent through
        ''' the shared queue.
        ''' </summary>
        Public Sub IndikationenRecallAsync()
            Dim Start As Date = Now
            Dim querys As New List(Of Datenbank.Query)
            Dim sSQL As New StringBuilder
            sSQL.Append("SELECT * FROM PSMittel.psindikation WHERE ")
            Dim irst As Boolean
            For Each mitell In DModell.Betriebsmittel.Pflanzenschutzmittel.PSListe.Values
                If mitell.AusPSMListe AndAlso mitell.Indikationen.Count > 0 Then
                    If irst Then sSQL.Append(" OR ")
                    sSQL.Append($" PSmittel = '{ mitell.Id}'")
                    irst = True
                End If
            Next
            ' With no matching agent the SQL would end in "WHERE ", so the method returns before
            ' querying.
            If Not irst Then Return
            Dim dt = DModell.Query(New Datenbank.Query(sSQL.ToString, Datenbank.DatenbankArt.Server), False, False)
            If dt IsNot Nothing Then
                For Each row In dt.Rows
                    Dim psi = CType(DModell.Betriebsmittel.PSIndikationen.createFromDataRow(New PsIndikation(DModell.Betriebsmittel.PSIndikationen), row), PsIndikation)
                    If DModell.Betriebsmittel.PSIndikationen.GetElement(psi.Id) IsNot Nothing Then

                    Else
                        querys.Add(psi.InsertQuery())

                    End If

                Next

            End If
            Dim i As Integer = querys.Count
            If i > 0 Then

                DModell.Query(querys, False, False)


                Datenmodel.Print.Log($"PsautoUpdate -> IndilkationRecall fertig: {( Now - Start).TotalMilliseconds / 1000} sec Anzahl: {i}", Nothing)
            End If


            Dim ZulassungsListe As New List(Of String)
            For Each Indi In DModell.Betriebsmittel.PSIndikationen.IndikationsListe.Values
                ZulassungsListe.Add(Indi.Id.ToString)
            Next
            ' The indication ids are placed into the "Indikation = '...'" terms in batches of
            ' 100.
            KulturZOnachpflegen(ZulassungsListe)
            Speichern()
        End Sub

        ''' <summary>
        ''' Collects indications whose end date is set while their agent has no end date or ends
        ''' later. These indications and their agents are reloaded from the server, and their update
        ''' queries run at once from a local list.
        ''' </summary>
        Public Sub AbgelaufeneIndikationen()
            Dim ListePs As New List(Of Guid)
            Dim ListeIndi As New List(Of Guid)
            Dim querys As New List(Of Datenbank.Query)
            For Each Indi In DModell.Betriebsmittel.PSIndikationen.IndikationsListe.Values
                If Indi.PSmittel Is Nothing Then Continue For
                If Indi.ZulassungsEnde.HasValue Then
                    ' An agent ending on or before the indication's end date is skipped; an
                    ' indication ending earlier than its agent is kept.
                    If Indi.PSmittel.Zulassungsende.HasValue AndAlso Indi.PSmittel.Zulassungsende <= Indi.ZulassungsEnde Then Continue For
                    ' Agent ids are added once, because several indications can share an agent;
                    ' each indication appears once in the dictionary.
                    If Not ListePs.Contains(Indi.PSmittel.Id.Value) Then ListePs.Add(Indi.PSmittel.Id.Value)
                    ListeIndi.Add(Indi.Id.Value)
                End If


            Next

            If ListeIndi.Count > 0 Then
                Dim irst As Boolean = False
                Dim query As New StringBuilder()
                query.Append("SELECT * FROM PSMittel.psindikation where ")
                For Each id In ListeIndi
                    If irst Then query.Append(" or ")
                    query.Append($"Id ='{id}'")
                    irst = True
                Next
                Dim dt = DModell.Query(New Datenbank.Query(query.ToString, Datenbank.DatenbankArt.Server), False, False)
                If dt IsNot Nothing Then

                    For Each row In dt.Rows
                        Dim Indi = CType(DModell.Betriebsmittel.PSIndikationen.createFromDataRow(New PsIndikation(DModell.Betriebsmittel.PSIndikationen), row), PsIndikation)

                        Indi.SetClone()
                        querys.Add(Indi.UpdateQuery)

                    Next
                End If

            End If

            If ListePs.Count > 0 Then

                Dim irst As Boolean = False
                Dim query As New StringBuilder()
                query.Append("SELECT * FROM PSMittel.psmittel where ")
                For Each id In ListePs
                    If irst Then query.Append(" or ")
                    query.Append($"Id ='{id}'")
                    irst = True
                Next
                Dim dt = DModell.Query(New Datenbank.Query(query.ToString, Datenbank.DatenbankArt.Server), False, False)
                If dt IsNot Nothing Then

                    For Each row In dt.Rows
                        Dim Mittel = CType(DModell.Betriebsmittel.Pflanzenschutzmittel.createFromDataRow(New PsMittel(DModell.Betriebsmittel.Pflanzenschutzmittel), row), PsMittel)

                        Mittel.SetClone()
                        querys.Add(Mittel.UpdateQuery)

                    Next
                End If
            End If

            If querys.Count > 0 Then
                DModell.Query(querys, False)
            End If

        End Sub

    End Class
End Namespace
