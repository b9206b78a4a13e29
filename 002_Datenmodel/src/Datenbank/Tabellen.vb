' Keeps the registry of table descriptions for the data model, together with the versionsliste
' table (Id, Name, Reihung) that records each table's stored version. Every known table name
' belongs to one of two numbered groups, and each group carries one storage kind; getDatenbankArt,
' Init, Update, hasAccess and hasMysql all work from these two group entries. addToMap merges
' incoming table entries into TabellenListe and, when a newer version appears, asks the owning
' DatenMaster to reload. setDatenbankArt copies a whole group's data into another backend in
' parallel tasks. Backup uses it with a temporary AccessAlt file and restores the previous group
' kinds in its Finally block.
Imports System.Data.OleDb
Imports System.Threading

Namespace Datenbank

    Public Class Tabellen
        Inherits DatenMaster

        Public Reihung As Integer
        ''' <summary>
        ''' Storage kind per table group. Both groups start as AccessAlt, so hasAccess and hasMysql
        ''' return False until setDatenbankArt or setDatenbankArtSync changes an entry.
        ''' </summary>
        Private DatenbankArten As Dictionary(Of Integer, DatenbankArt) = New Dictionary(Of Integer, DatenbankArt) From
                {
                    {1, Datenbank.DatenbankArt.AccessAlt},
                    {2, Datenbank.DatenbankArt.AccessAlt}
            }

        ''' <summary>
        ''' Keyed by Tabelle.Name as passed to addToMap. setDatenbankArt and setDatenbankArtSync
        ''' look entries up with the lowercased group names, and the default Dictionary comparer is
        ''' case-sensitive, so they reach only entries registered under lowercase names.
        ''' </summary>
        Public Property TabellenListe As Dictionary(Of String, Tabelle) = New Dictionary(Of String, Tabelle)
        ''' <summary>
        ''' Table names per group number. The constructor lowercases every entry in place, and
        ''' getDatenbankArt relies on that because it lowercases the requested name before calling
        ''' Contains.
        ''' </summary>
        Private DatenBankArtStrings As New Dictionary(Of Integer, List(Of String)) From
            {
                {
                    1,
                    New List(Of String) From {
                        "Kontakt", "Betrieb", "KulturGruppe", "Kultur", "Mitarbeiter",  ' Betrieb
                        "Arbeitsgang", "MaschinenKombi", "ArtenGLDetail", "GeoDaten", "Sorte", "PSMittel", "PSIndikation", "KulturZO", "Mineralduenger", "WirtschaftsDuenger",
                        "Zwischenfrucht", "Wasserherkunft", "Schlag", "Satz", "KontrollWerte", "Sammelbuchung", "BuchungsZuordnung", ' Tabellen für "Buchfuehrung"
                        "MineralduengerDetail", "WasserDetail", "WirtschaftsduengerDetail", "PflanzenschutzRahmen", "PflanzenschutzDetail", "BetriebsmittelJahresStart", "ErnteDetail", "KontrollDetail", "NminDetail", "BestellDetail", "WeideDetail", "BeratungDetail", "Vorlage", "VorlagenDetail", "ErfassungsVorlagen", "Duengebedarf", ' von foreign dataParent
                        "Settings", "SpritzDuese", "Terminal", "SonstigeDetail", "BeratungBilder",  ' von foreign dataParent
                        "WDZuAbgaengeMengen", "ZuAbgaengeMengen", "Verbundbuchung", "TrackingSequenz", "TrackingPunkt", "BeaconZuordnung", "Maschine",  ' Mitarbeiter
                        "Tierbestand", "BetriebsNummer", "Verpackung", "KulturVerpackung", "TrackingSpur", "PSMauflagen"
                        }
                },
                {
                    2,
                    New List(Of String) From {
                        "Gemarkung", "Eigentuemer", "Flurstueck", "BUStufen", "Obstunterlagen", "Klone", "MaschinenZuordnung", "ObstanlagenDaten", "Jahreswert", "ObstBiodiversitaet",
                        "SchlagFlurstueckZuordnung", "BodenProben", "BUZuordnung", "UserSettings", "PSAuflagenZuordnung", "SpruehProgramm", "ObstPrognoseModell", "KulturJahresertrag", "JahresertragsModell",
                        "PSWirkstoffe",
                        "PSWirkstoffGehalte",
                        "StoffStromEigenmaterial",
                        "StoffStromBuchung",
                        "Lagerstandort",
                        "LagerZelle",
                        "LagerNutzung",
                        "Einlagerung",
                        "Auslagerung",
                        "LagerBehandlung",
                        "LagerBelueftung",
                        "LagerReinigung",
                        "LagerKontrolle",
                        "LagerVorfall",
                        "LagerSchaedling",
                        "Umlagerung",
                        "MaschineISOxml",
                        "MaschinenISOsolo",
                        "IsoXmlBuchungsInfo",
                        "JahreskostenMaschinen",
                        "KommunikationsLog"
                        }
                }
            }
        ''' <summary>
        ''' Finds the group that contains the name and returns that group's current kind. Example:
        ''' "Schlag" becomes "schlag", is found in group 1, and DatenbankArten(1) is returned.
        ''' versionsliste and unknown names return Nothing, and unknown names are also logged as an
        ''' error.
        ''' </summary>
        Friend Function getDatenbankArt(Name As String) As DatenbankArt

            Name = Name.ToLower

            If Name = "versionsliste" Then Return Nothing

            For Each el In DatenBankArtStrings
                If el.Value.Contains(Name) Then Return DatenbankArten(el.Key)
            Next

            Print.Fehler("Datenmodel -> Tabellen -> getDatenbankArt(): ungültige DatenbankArt in Tabelle: " + Name)
            Return Nothing
        End Function
        ''' <summary>
        ''' Throws KeyNotFoundException for any number other than 1 or 2.
        ''' </summary>
        Friend Function getDatenbankArt(i As Integer) As DatenbankArt

            Return DatenbankArten(i)
        End Function
        ''' <summary>
        ''' Relabels a group without moving any data. It stores the kind and pushes it to each
        ''' registered table of the group and to the versionsliste description. It returns early
        ''' when the kind is unchanged, so nothing is propagated in that case.
        ''' </summary>
        Public Sub setDatenbankArtSync(Nummer As Integer, value As DatenbankArt)
            If DatenbankArten(Nummer) = value Then Exit Sub
            DatenbankArten(Nummer) = value
            For Each Tab As String In DatenBankArtStrings(Nummer)
                If TabellenListe.ContainsKey(Tab) Then TabellenListe(Tab).DatenbankArt = value
            Next
            If Tabelle IsNot Nothing Then Tabelle.DatenbankArt = value
        End Sub
        ''' <summary>
        ''' Writes the registry itself. It recreates the versionsliste table in the given backend
        ''' through createOrDrop, then sends one batch with an insert query per registered table,
        ''' skipping the entry keyed exactly "TrackingPunkt".
        ''' </summary>
        Public Overrides Sub writeAllToDatabase(DatenbankArt As DatenbankArt)
            Tabelle.DatenbankArt = DatenbankArt
            Tabelle.createOrDrop()
            Dim insert As New List(Of Query)
            For Each Tab As String In TabellenListe.Keys
                If Tab = "TrackingPunkt" Then
                    Continue For
                Else
                    insert.Add(TabellenListe(Tab).InsertQuery())
                End If
            Next
            Datenmodel.Query(insert, True, False)

        End Sub
        ''' <summary>
        ''' The group lists must be lowercased here, before any getDatenbankArt or setDatenbankArt
        ''' call. MyType is the type that UpdateDatenbank instantiates for each row.
        ''' </summary>
        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)

            HauptKlasse = True
            For Each ahb In DatenBankArtStrings.Values
                For pos = 0 To ahb.Count - 1
                    ahb(pos) = ahb(pos).ToLower
                Next
            Next
            Variablenname = "TabellenListe"

            MyType = GetType(Tabelle)
            _datenArt = Stuff.KeyFunktionen.UUIDArt.Allgemein
        End Sub

        Public Overrides Function InitServer() As DatenMaster

            ' The Boolean result of Init is discarded; only the base result is returned.
            Init()
            Return MyBase.InitServer()

        End Function
        Public Overrides Function Init() As Boolean

            Dim ret As Boolean = True

            ' Rebuilds the versionsliste description, then creates the table and runs the base
            ' Init once for each backend that at least one group uses. AccessAlt triggers neither
            ' branch. ret becomes False if either base Init fails, but both branches still run.
            Tabelle = New Tabelle(Me, "versionsliste", "", New Dictionary(Of String, Spalte) From
               {
                    {"Id", New Spalte("", DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Allgemein, Nothing, False, False)},
                    {"Name", New Spalte("", DatenArt.VARCHAR(100))},
                    {"Reihung", New Spalte("", DatenArt.INT)}
               }, False, Nothing)

            If hasAccess() Then
                Tabelle.DatenbankArt = DatenbankArt.Access
                Tabelle.create()
                If Not MyBase.Init() Then ret = False

            End If
            If hasMysql() Then
                Tabelle.DatenbankArt = DatenbankArt.Mysql
                Tabelle.create()
                If Not MyBase.Init Then ret = False

            End If

            Return ret

        End Function
        ''' <summary>
        ''' Runs the same per-backend pass as Init without creating the table. When both backends
        ''' are in use, Tabelle.DatenbankArt ends on Mysql.
        ''' </summary>
        Public Overrides Sub Update()
            If hasAccess() Then
                Tabelle.DatenbankArt = DatenbankArt.Access
                MyBase.Init()
            End If
            If hasMysql() Then
                Tabelle.DatenbankArt = DatenbankArt.Mysql
                MyBase.Init()
            End If
        End Sub
        ''' <summary>
        ''' Loads the versionsliste rows whose version column is greater than the known version and
        ''' turns each row into a new Tabelle through createElement. If the query returns Nothing,
        ''' the method ends without any message.
        ''' </summary>
        Private Sub UpdateDatenbank(DatenbankArt As DatenbankArt)
            Tabelle.DatenbankArt = DatenbankArt
            Dim data = Datenmodel.Query(New Query($"SELECT * FROM {Query.getTabellenname(DatenbankArt, Tabelle.Name)} WHERE ({Query.getSpaltenname(DatenbankArt, "version")} > '{Tabelle.Version}')", Tabelle.DatenbankArt, Nothing, False), False, False)
            If data Is Nothing Then Exit Sub

            For i = 0 To data.Rows.Count - 1
                ' Activator passes Me as the only constructor argument of MyType.
                Dim k = Activator.CreateInstance(MyType, New Object() {Me})
                createElement(k, data.Rows(i))
            Next
        End Sub
        ''' <summary>
        ''' Returns True as soon as any group uses Mysql; hasAccess below does the same for Access.
        ''' </summary>
        Public Function hasMysql() As Boolean
            For Each va In DatenbankArten.Values
                If va = DatenbankArt.Mysql Then Return True
            Next
            Return False
        End Function
        Public Function hasAccess() As Boolean
            For Each va In DatenbankArten.Values
                If va = DatenbankArt.Access Then Return True
            Next
            Return False
        End Function
        ''' <summary>
        ''' Merges one Tabelle into the registry and returns the instance the caller should keep.
        ''' </summary>
        Public Overrides Function addToMap(o2 As Object) As Object

            Dim _Tabelle = DirectCast(o2, Tabelle)
            Dim Name = _Tabelle.Name
            Select Case Name
                Case "versionsliste", "" '( hier kommt es immer zu einem FEhler, weil Tabellen unnötigerweise in die Liste eingetragen werden
                    Return _Tabelle
            End Select

            ' The group kind is assigned first. For a name that is already registered, it is
            ' overwritten below when the incoming entry has a dataParent.
            _Tabelle.DatenbankArt = getDatenbankArt(Name)

            If TabellenListe.ContainsKey(Name) Then
                Dim oldTable = TabellenListe(Name)
                ' An entry with a dataParent replaces the stored one but inherits its version,
                ' kind, Insert and Id. Because the version is copied over, the newer-version check
                ' below can only fire for incoming entries without a dataParent.
                If _Tabelle.dataParent IsNot Nothing Then
                    TabellenListe(Name) = _Tabelle
                    _Tabelle.Version = oldTable.Version
                    _Tabelle.DatenbankArt = oldTable.DatenbankArt
                    _Tabelle.Insert = oldTable.Insert   '  -> wird nur über versionsliste geted, da an anderer Stelle (Setting ausgelöst) nicht mit valueChanged abgefangen wird , da undefiniertes Setzen
                    _Tabelle.Id = oldTable.Id
                End If
                ' A newer version reloads the owning DatenMaster when the entry's Reihung is
                ' nonzero; on the server this also requires that parent's komplettGelesen to be
                ' above zero. Example: a stored version of 3 and an incoming 4 on a client with
                ' Reihung 1 calls UpdateTabelle, then the stored entry takes version 4 and the
                ' incoming Id.
                If _Tabelle.Version > oldTable.Version AndAlso (Not Datenmodel.IstServer OrElse oldTable.dataParent?.komplettGelesen > 0) Then 'serverseits wird reihenfolge später überprüft
                    'auf Server wird Reihung nicht benötigt, da hier nie komplett initalisiert wird
                    If _Tabelle.Reihung Then UpdateTabelle(oldTable.dataParent)
                    oldTable.Version = _Tabelle.Version
                    oldTable.Id = _Tabelle.Id
                End If
            Else
                ' On a client, a new name without an Id gets a fresh Id, and its insert query is
                ' sent immediately. On the server, such an entry is registered as it is.
                If Not _Tabelle.Id.HasValue AndAlso Not Datenmodel.IstServer Then
                    _Tabelle.CreateNewId()
                    'Das hier ist ein Fehler bei Tabellenaktualisierungen, weil ein InsertQuery über eine Tabellenaktualisierung eine fehlerhaft Version in die Versionsliste schreibt
                    Datenmodel.Query(_Tabelle.InsertQuery(), True, False)
                End If
                TabellenListe(Name) = _Tabelle
            End If
            Return _Tabelle

        End Function

        Public Sub UpdateTabelle(dataParent As DatenMaster)

            ' A Nothing parent is ignored. The server calls Update on the current thread, while
            ' clients route the call through the dispatcher.
            If dataParent Is Nothing Then Exit Sub
            If Datenmodel.IstServer Then

                If dataParent Is Nothing Then
                Else
                    dataParent.Update()

                End If
            Else
                UpdateTabelleDispatched(dataParent)
            End If


        End Sub
        Private Sub UpdateTabelleDispatched(dataParent As DatenMaster)
            Dim disp = Datenmodel.Dispatcher

            ' Runs directly when there is no dispatcher or the caller is already on its thread.
            ' Otherwise Invoke blocks until this same method has run again on the dispatcher
            ' thread, where CheckAccess succeeds.
            If disp Is Nothing OrElse disp.CheckAccess Then
                If dataParent Is Nothing Then
                Else
                    dataParent.Update()
                End If
            Else
                disp.Invoke(New Action(Of Object)(AddressOf UpdateTabelleDispatched), dataParent)
            End If
        End Sub

        ''' <summary>
        ''' Inserts only tables that have no version yet. Access and Mysql build the same queries;
        ''' any other kind is logged and skipped. No batch is sent when no table qualifies.
        ''' </summary>
        Public Sub createTabelle()

            Dim Service As New List(Of Query)

            For Each Tab As Tabelle In TabellenListe.Values
                If Tab.Version IsNot Nothing Then Continue For
                If Tab.DatenbankArt = Datenbank.DatenbankArt.Access Then
                    Service.AddRange(Tab.InsertQuery())
                ElseIf Tab.DatenbankArt = Datenbank.DatenbankArt.Mysql Then
                    Service.AddRange(Tab.InsertQuery())
                Else
                    Print.Fehler("Datenmodel -> Datenbank -> Tabellen -> createTabelle(): Datenbankart " & Tab.DatenbankArt.ToString & " nicht gefunden")
                End If
            Next
            If Service.Count <> 0 Then
                Datenmodel.Query(Service, True, False)
            End If
        End Sub

        ''' <summary>
        ''' Reapplies each table's group kind. Me.Tabelle is reassigned on every pass, so afterwards
        ''' it refers to the last enumerated entry instead of the versionsliste description.
        ''' </summary>
        Public Sub setAll()
            For Each Tab As Tabelle In TabellenListe.Values
                Me.Tabelle = Tab
                Tabelle.DatenbankArt = getDatenbankArt(Tabelle.Name)
            Next
        End Sub

        ''' <summary>
        ''' Copies the tracking point table into the AccessAlt backup file in batches, then restores
        ''' the table's kind.
        ''' </summary>
        Private Async Function BackupTrackingPunkte(trackingPunkte As Boolean) As Task
            If Not trackingPunkte Then Exit Function
            ' The first await hands control back to Backup, so the group copies and this copy run
            ' side by side.
            Await Task.Delay(1)

            Dim Tab = Datenmodel.Buchungen.TrackingSequenzen.TrackingPunktTabelle
            Dim DattenbankArt = Tab.DatenbankArt
            Dim dRM = Datenmodel.Query(New Query("SELECT * FROM " & Tab.Name, Tab.DatenbankArt, Nothing, False), False, False)
            Dim Versions As New List(Of Query)
            ' Switching the kind makes create() build the table in the AccessAlt file. The
            ' original kind, saved in DattenbankArt, is restored after the loop.
            Tab.DatenbankArt = Datenbank.DatenbankArt.AccessAlt
            Tab.create()
            Dim anz = 0
            Dim count = dRM.Rows.Count
            For i = 0 To dRM.Rows.Count - 1
                ' In VB, locals declared without an initializer in a loop body keep their values
                ' between iterations. index therefore counts up to 100 and anzahl accumulates over
                ' the whole loop.
                Dim index As Integer
                Dim anzahl As Integer
                If anz = 0 Then Versions.Clear()
                Versions.Add(Buchen.TrackingPunkt.InsertQuery(dRM.Rows(i), Tab))

                anz += 1
                ' Flushes every 1000 rows. Example: 2500 rows give batches of 1000 and 1000 inside
                ' the loop and the last 500 after it.
                If anz >= 1000 Then
                    Datenmodel.AccessALT.Query(Versions, True, False)
                    Versions.Clear()
                    anz = 0
                End If
                index += 1
                ' Every 100 rows, a progress event reports the rows done so far against the total
                ' and is followed by a 30 ms pause.
                Select Case index
                    Case 100
                        index = 0
                        anzahl += 100
                        Datenmodel.OnRaiseDatenEvent(DatenEventTyp.TrackingPunkte, "Punkte", anzahl, count, Nothing)
                        Await Task.Delay(30)


                End Select

            Next
            Datenmodel.AccessALT.Query(Versions, True, False)
            Tab.DatenbankArt = DattenbankArt
            Versions = Nothing
            Datenmodel.OnRaiseDatenEvent(DatenEventTyp.TrackingPunkte, "Fertig", 0, -1, Nothing)

            Await Task.Delay(20)

        End Function


        ''' <summary>
        ''' Copies tracking tracks like BackupTrackingPunkte but builds each INSERT statement by
        ''' hand and raises a progress event with a 1 ms pause on every row.
        ''' </summary>
        Private Async Function BackupTrackingSpuren(speichern As Boolean) As Task
            If speichern = False Then Exit Function
            Await Task.Delay(1)

            Dim Tab = Datenmodel.Buchungen.TrackingSequenzen.TrackingSpuren.Tabelle
            Dim DatenbankArt = Tab.DatenbankArt
            Dim dRM = Datenmodel.Query(New Query("SELECT * FROM " & Tab.Name, Tab.DatenbankArt, Nothing, False), False, False)
            Dim Versions As New List(Of Query)
            Tab.DatenbankArt = Datenbank.DatenbankArt.AccessAlt
            Tab.create()
            Dim anz = 0
            Dim count = dRM.Rows.Count
            For i = 0 To dRM.Rows.Count - 1
                If anz = 0 Then Versions.Clear()
                Dim r = dRM.Rows(i)
                ' Positionen is written as a hex literal. BitConverter.ToString yields
                ' dash-separated pairs, for example bytes 1 and 171 give "01-AB", which becomes
                ' 01AB.
                Versions.Add(New Query($"INSERT INTO {Tab.Name} (Id, Positionen, geloescht) VALUES ({"'" & r("Id").ToString & "'"}, {BitConverter.ToString(r("Positionen")).Replace("-", "")},{r("geloescht")})", DatenbankArt, Nothing, False))


                anz += 1

                ' After ten rows anz is reset, and the Clear at the top of the next iteration
                ' empties the batch whether or not it was sent.
                If anz >= 10 Then
                    If r("Positionen") Then Datenmodel.AccessALT.Query(Versions, True, False)

                    anz = 0


                End If

                Datenmodel.OnRaiseDatenEvent(DatenEventTyp.TrackingPunkte, "Punkte", i, count, Nothing)

                Await Task.Delay(1)
            Next
            ' Sends the statements added since the last reset.
            Datenmodel.AccessALT.Query(Versions, True, False)
            Tab.DatenbankArt = DatenbankArt
            Versions = Nothing
            Datenmodel.OnRaiseDatenEvent(DatenEventTyp.TrackingPunkte, "Fertig", 0, -1, Nothing)

            Await Task.Delay(20)

        End Function
        ''' <summary>
        ''' Moves a group to another backend. With speichern set to False it only relabels, like
        ''' setDatenbankArtSync. Otherwise everything before the first Await runs synchronously on
        ''' the caller's thread, including connecting and the one-second sleep for AccessAlt.
        ''' </summary>
        Public Async Function setDatenbankArt(Nummer As Integer, value As DatenbankArt, Optional speichern As Boolean = True) As Task

            If DatenbankArten(Nummer) = value Then Exit Function
            DatenbankArten(Nummer) = value
            If Not speichern Then
                For Each Tab As String In DatenBankArtStrings(Nummer)
                    If TabellenListe.ContainsKey(Tab) Then TabellenListe(Tab).DatenbankArt = value
                Next
                If Tabelle IsNot Nothing Then Tabelle.DatenbankArt = value

                Exit Function
            End If
            If value = DatenbankArt.Access Then
                ' When no Access object exists, one is created with an empty connection string
                ' before its database is created and connected.
                If Datenmodel.Access Is Nothing Then
                    Datenmodel.Access = New Access(value)
                    Datenmodel.Access.setConnectionString("")
                End If
                Datenmodel.Access.CreateDatabase()
                Datenmodel.Access.Connect()

            End If
            If value = DatenbankArt.Mysql Then
                Datenmodel.Mysql.Connect(False, False)

            End If
            If value = DatenbankArt.AccessAlt Then
                Datenmodel.AccessALT.CreateDatabase()
                Datenmodel.AccessALT.Connect()

                Thread.Sleep(1000)


            End If


            ' For each registered table of the group, its DatenMaster writes all its data to the
            ' new kind on the thread pool. trackingpunkt is skipped here, and names that are not
            ' registered are logged.
            Dim aufgaben As New List(Of Task)
            For Each Tab As String In DatenBankArtStrings(Nummer)
                If Tab = "trackingpunkt" Then
                ElseIf Not TabellenListe.ContainsKey(Tab) Then
                    Print.Fehler("Datenmodel -> Tabellen -> setDatenbankArt: " & Tab & " fehlt")
                Else
                    aufgaben.Add(Task.Run(Sub() TabellenListe(Tab).dataParent.writeAllToDatabase(value)))
                End If
            Next
            Dim anz = aufgaben.Count
            Dim alleAufgaben As New List(Of Task)(aufgaben)
            Dim c = 0
            ' Polls the tasks. Each pass removes the first finished task and rescans at once; when
            ' none has finished, it reports c/anz and waits 100 ms. Example: with 5 tasks of which
            ' 2 are done, c is 2 and the message reads 2/5.
            While c < anz
                For i = 0 To aufgaben.Count - 1
                    If aufgaben(i).IsCompleted Then
                        aufgaben.RemoveAt(i)
                        c += 1
                        Continue While
                    End If
                Next
                Datenmodel.OnRaiseDatenEvent(DatenEventTyp.Ladefortschritt, "Schreibe Daten in Datenbank " & c.ToString & "/" & anz.ToString, c, anz, Nothing)
                Await Task.Delay(100)
            End While
            ' Failed table writes are rethrown here once all tasks have finished.
            Await Task.WhenAll(alleAufgaben)
        End Function

        ''' <summary>
        ''' Creates a fresh AccessAlt file at path and copies both groups, and optionally the
        ''' tracking points, into it while services are stopped.
        ''' </summary>
        Public Async Function Backup(path As String, Optional trackingPunkte As Boolean = True) As Task(Of Boolean)
            Datenmodel.OnRaiseDatenEvent(DatenEventTyp.StartBackup, "Schreibe Daten in Backup-Datei", 0, -1, Nothing)
            Dim time = Now

            Datenmodel.DiensteStoppen()

            ' These kinds are restored by setDatenbankArtSync in Finally, which only relabels
            ' tables and copies no data back.
            Dim DatenbankART1 = DatenbankArten(1)
            Dim DatenbankART2 = DatenbankArten(2)
            Try
                Datenmodel.AccessALT = New Access(DatenbankArt.AccessAlt)
                Datenmodel.AccessALT.setConnectionString(path)
                ' Any existing file at path is removed so that CreateDatabase starts from an empty
                ' file.
                IO.File.Delete(path)
                Datenmodel.AccessALT.CreateDatabase()
                Datenmodel.AccessALT.Connect()
                ' All three tasks are started before any of them is awaited, so they overlap. A
                ' group already on AccessAlt finishes immediately because its kind does not
                ' change.
                Dim batask = setDatenbankArt(1, DatenbankArt.AccessAlt, True)
                Dim mysqltask = setDatenbankArt(2, DatenbankArt.AccessAlt, True)
                Dim punktetask = BackupTrackingPunkte(trackingPunkte)
                Await batask
                Await mysqltask
                Await punktetask
                Debug.WriteLine("FERTIG")

                ' After the data copies, the registry itself is written into the backup file.
                writeAllToDatabase(DatenbankArt.AccessAlt)
            Finally
                ' Runs on both success and failure, so the backup connection is always dropped and
                ' the services are always restarted.
                If Datenmodel.AccessALT IsNot Nothing Then Datenmodel.AccessALT.Close()
                Datenmodel.AccessALT = Nothing
                setDatenbankArtSync(1, DatenbankART1)
                setDatenbankArtSync(2, DatenbankART2)

                Datenmodel.OnRaiseDatenEvent(DatenEventTyp.LadenKomplett, "", 0, -1, Nothing)
                Datenmodel.DiensteStarten()
            End Try
            ' Logs the elapsed time in seconds, rounded to one decimal place.
            Print.LogLokal("Backup in " & Stuff.Stuff.round((Now - time).TotalMilliseconds / 1000, 1) & "s erstellt: " & path)
            ' Returns True when no exception was thrown.
            Return True

        End Function

    End Class

End Namespace
