' Keeps an in-memory map of one database table's rows, keyed by Guid, and moves data between that
' map and the database. Init or InitServer must run first, because InitPrivate binds MapObject by
' reflection to the derived class's property named by Variablenname; Init then loads all rows.
' Init, Update and readFromDatabase each turn every DataRow into an instance of MyType through
' createElement. createElement fills properties from the table's columns, lets a derived class
' adjust or reject the element, and merges it into MapObject via addToMap, which raises
' MapObjectChanged. writeAllToDatabase calls createOrDrop on the table and writes the map back
' with batched INSERT statements.
Imports Datenmodel.Stuff.KeyFunktionen
Public Class DatenMaster

    'Wird nur als Refferenz auf eine Tabelle verwendet
    Public Tabelle As Datenbank.Tabelle

    Public HauptKlasse As Boolean = False

    ''' <summary>
    ''' Element type built with Activator.CreateInstance, passing this master as the only
    ''' constructor argument; createFromDataRow looks up its properties by the column keys in
    ''' Tabelle.spalten.
    ''' </summary>
    Friend MyType As Type

    ''' <summary>
    ''' Name of the property on the derived class that holds the element dictionary; InitPrivate
    ''' reads it by reflection, so it must match that property's name exactly.
    ''' </summary>
    Protected Variablenname As String


    ''' <summary>
    ''' Gibt an ob der Parent (normalerweise das Objekt) existiert
    ''' </summary>
    Public realParent As Object = True
    ''' <summary>
    ''' Elemente der Datenbank in dem Objekt. Sortiert nach ID
    ''' </summary>
    Public Property MapObject As Object

    ''' <summary>
    ''' Owning data model, used to run queries and to find other masters and the Stammdaten.
    ''' </summary>
    Friend Datenmodel As Daten
    ''' <summary>
    ''' 0 until read, 1 once readFromDatabase without a filter has started an updater run, 2 after
    ''' Update has finished, even if it failed.
    ''' </summary>
    Public komplettGelesen As Integer = 0

    Friend _datenArt As UUIDArt
    Sub New(Datenmodel As Daten)
        Me.Datenmodel = Datenmodel
    End Sub

    ''' <summary>
    ''' Largest number GetValueFromUUID extracts from the map keys; an empty map gives 0, and values
    ''' of 0 or below never raise it.
    ''' </summary>
    Friend ReadOnly Property MaxKey As Integer
        Get
            Dim max = 0
            For Each k As Guid In MapObject.Keys
                If GetValueFromUUID(k) > max Then
                    max = GetValueFromUUID(k)
                End If
            Next
            Return max
        End Get
    End Property

    ''' <summary>
    ''' Löscht die Tabelle falls sie Existiert
    ''' Erstellt eine neue Tabelle
    ''' Versucht dann alle Elemente zuspeichern
    ''' </summary>
    Public Overridable Sub writeAllToDatabase(DatenbankArt As Datenbank.DatenbankArt)
        ' The target kind is set before the realParent check, so it changes even when nothing is
        ' written.
        Tabelle.DatenbankArt = DatenbankArt
        If Not realParent Then Exit Sub
        If MapObject Is Nothing Then
            Print.Fehler("DatenMaster -> writeAllToDatabase: MapObject is Nothing bei " & MyType.ToString)
            Exit Sub
        End If

        Tabelle.createOrDrop()
        'Die alten Query´s ausführen
        Dim sender As Action(Of String) = Sub(q As String)

                                              ' Every value string in the batch starts with ", ",
                                              ' so Substring(2) drops the leading separator; for
                                              ' example ", (a), (b)" becomes "(a), (b)" in one
                                              ' multi-row INSERT. An empty batch sends nothing.
                                              If q <> "" Then
                                                  Datenmodel.Query(New Datenbank.Query($"INSERT INTO {Datenbank.Query.getTabellenname(Tabelle.DatenbankArt, Tabelle.Name)} ({Tabelle.getSpaltenString()}) VALUES {q.Substring(2)}", Tabelle.DatenbankArt), True)
                                              End If

                                          End Sub

        Dim query = ""
        Dim neueQuery As New List(Of Datenbank.Query)

        For Each m In MapObject.Values
            ' Elements with an empty Guid are never written; every other element has its Insert
            ' flag cleared.
            If DirectCast(m.Id, Guid) = Guid.Empty Then Continue For
            m.Insert = False

            ' Only elements of this same table on a non-Access target are batched into multi-row
            ' INSERT strings; elements of another table or any Access target get their own
            ' InsertQuery, run as one list after the batches.
            If Tabelle.Name = m.Tabelle.Name AndAlso Tabelle.DatenbankArt <> Datenbank.DatenbankArt.Access AndAlso Tabelle.DatenbankArt <> Datenbank.DatenbankArt.AccessAlt Then
                query = query & $", {m.getValueQueryString}"
                ' Flushes once the batch passes 20000 characters, which keeps each statement near
                ' that size; the last partial batch is sent after the loop.
                If query.Length > 20000 Then
                    sender(query)
                    query = ""
                End If
            Else
                neueQuery.Add(m.InsertQuery)
            End If
        Next
        sender(query)

        If neueQuery.Count > 0 Then
            Datenmodel.Query(neueQuery)
        End If
    End Sub

    ''' <summary>
    ''' Like MaxKey, but values of 90000000 and above are ignored; for example, keys yielding 12,
    ''' 90000005 and 40 give 40.
    ''' </summary>
    Friend ReadOnly Property MaxLowKey As Integer
        Get
            Dim max = 0
            For Each k As Guid In MapObject.Keys
                Dim value = GetValueFromUUID(k)
                If value > max AndAlso value < 90000000 Then
                    max = value
                End If
            Next
            Return max
        End Get
    End Property

    Public Overridable Sub readFromDatabase(Optional builder As Datenbank.Querybuilder = Nothing)
        ' A missing builder becomes an empty one, which counts as unfiltered.
        If builder Is Nothing Then builder = New Datenbank.Querybuilder("")


        Dim keinFilter = builder.where = "" AndAlso builder.join.Count = 0


        If keinFilter Then
            If komplettGelesen = 0 Then komplettGelesen = 1
            ' Without a filter nothing is queried here; the updater run refreshes the data, and
            ' komplettGelesen only moves from 0 to 1.
            Datenmodel.Updater.singleRun(Datenmodel)
        Else

            Dim query = builder.createQuery(Tabelle.Name)
            ' Filtered reads go through the Mysql connection rather than Datenmodel.Query.
            Dim dt = Datenmodel.Mysql.Query(query)

            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Exit Sub
            If Not query.join Then
                For i = 0 To dt.Rows.Count - 1
                    Dim o = Activator.CreateInstance(MyType, Me)
                    createElement(o, dt.Rows(i))
                Next
            Else
                Dim rowMap As New Dictionary(Of DatenMaster, Dictionary(Of Guid, DataRow))
                rowMap(Me) = New Dictionary(Of Guid, DataRow)
                ' One row dictionary for this master and one for each join's parent, each keyed by
                ' that master's own Id column.
                For Each joinMaster In builder.join
                    rowMap(joinMaster.parent) = New Dictionary(Of Guid, DataRow)
                Next
                For Each row As DataRow In dt.Rows
                    For Each masterList In rowMap

                        ' A joined row carries the Id of every joined table, and only the first
                        ' row per Id is kept, so a row repeated by a one-to-many join is created
                        ' once.
                        Dim masterId = Stuff.Stuff.getDBItem(row, masterList.Key.Tabelle?.Name & ".Id", masterList.Key.Tabelle, Datenbank.DatenArt.UUID)
                        If masterId IsNot Nothing AndAlso Not masterList.Value.ContainsKey(DirectCast(masterId, Guid)) Then
                            masterList.Value(DirectCast(masterId, Guid)) = row
                        End If

                    Next
                Next

                Dim masterToCreate As New List(Of DatenMaster)

                ' Creation order is the joins marked zuerst, then this master, then the joins
                ' marked danach, so elements referenced through getObjectByUUIDArt can already be
                ' in their maps when createFromDataRow resolves them.
                For Each j In builder.join
                    If j.reihenfolge = Datenbank.Reihenfolge.zuerst Then masterToCreate.Add(j.parent)
                Next
                masterToCreate.Add(Me)
                For Each j In builder.join
                    If j.reihenfolge = Datenbank.Reihenfolge.danach Then masterToCreate.Add(j.parent)
                Next

                For Each m In masterToCreate
                    For Each row In rowMap(m).Values
                        Dim o = Activator.CreateInstance(m.MyType, m)
                        m.createElement(o, row)
                    Next
                Next
            End If

        End If
    End Sub

    Public Overridable Function InitServer() As DatenMaster
        ' Runs no query and only binds MapObject, which leaves the map to be filled elsewhere.
        InitPrivate("", 0)
        Return Me
    End Function

    Private Function InitPrivate(query As String, DatenbankArt As Datenbank.DatenbankArt) As Boolean

        MapObject = Me.GetType().GetProperty(Variablenname).GetValue(Me)


        'Wenn der Query "" bleibt, kann füllt sich das MapObject nicht selber,
        'der Datenmaster füllt dann MapObject (siehe AnlageExtras von zählerstand)
        If query = "" Then
            Return True
        End If
        Dim DT = Datenmodel.Query(New Datenbank.Query(query, DatenbankArt))
        If DT Is Nothing Then
            Print.Log($"Datenmaster -> InitPrivate -> {Tabelle.Name}")
            Return False
        End If

        ' versionsliste rows are keyed by Reihung and created in ascending Reihung order; a later
        ' row with the same Reihung replaces the earlier one.
        If Tabelle.Name = "versionsliste" Then
            Dim verisonsListe As New Dictionary(Of Integer, DataRow)
            For i As Integer = 0 To DT.Rows.Count - 1
                verisonsListe(DT.Rows(i)("Reihung")) = DT.Rows(i)
            Next
            Dim ints = verisonsListe.Keys.ToList
            ints.Sort()
            For Each it In ints
                Dim o = Activator.CreateInstance(MyType, Me)
                createElement(o, verisonsListe(it))
            Next
        Else
            For i As Integer = 0 To DT.Rows.Count - 1
                Dim o = Activator.CreateInstance(MyType, Me)
                createElement(o, DT.Rows(i))
            Next
        End If

        Return True
    End Function

    Public Overridable Function Init() As Boolean
        Dim altesAccess = Datenmodel.altesAccess
        ' With old Access the AccessName table is read, and the query is blanked when that name is
        ' empty or the old database doesn't exist, so InitPrivate only binds the map.
        Dim query = $"SELECT * FROM {Datenbank.Query.getTabellenname(Tabelle.DatenbankArt, If(altesAccess, Tabelle.AccessName, Tabelle.Name))}"
        If altesAccess AndAlso Tabelle.AccessName = "" Then query = ""
        If altesAccess AndAlso Not Datenmodel.AccessALT.DbExist Then
            query = ""
        End If
        Return InitPrivate(query, If(altesAccess, Datenbank.DatenbankArt.AccessAlt, Tabelle.DatenbankArt))
    End Function

    Public Overridable Sub Update()
        Try

            Dim query As String
            ' Access targets need a #month/day/year h:m:s# literal, while the others get a quoted
            ' zero-padded 'yyyy-MM-dd HH:mm:ss' string; for example, month 3 and day 7 give
            ' #3/7/... in one case and '...-03-07 ...' in the other.
            Dim updateAbfrage = Tabelle.DatenbankArt = Datenbank.DatenbankArt.Access OrElse Tabelle.DatenbankArt = Datenbank.DatenbankArt.AccessAlt

            If Not Tabelle.Version.HasValue Then
                'Init wurde bisher nicht aufgerufen
                query = $"SELECT * FROM {Datenbank.Query.getTabellenname(Tabelle.DatenbankArt, Tabelle.Name)}"
            Else
                Dim DateTimeString As String = Tabelle.Version.Value.Year.ToString.PadLeft(4, "0") & "-" & Tabelle.Version.Value.Month.ToString.PadLeft(2, "0") & "-" & Tabelle.Version.Value.Day.ToString.PadLeft(2, "0") & " " & Tabelle.Version.Value.Hour.ToString.PadLeft(2, "0") & ":" & Tabelle.Version.Value.Minute.ToString.PadLeft(2, "0") & ":" & Tabelle.Version.Value.Second.ToString.PadLeft(2, "0")
                If updateAbfrage Then
                    DateTimeString = $"#{ Tabelle.Version.Value.Month}/{ Tabelle.Version.Value.Day}/{ Tabelle.Version.Value.Year} {Tabelle.Version.Value.Hour}:{ Tabelle.Version.Value.Minute}:{ Tabelle.Version.Value.Second}#"
                Else
                    DateTimeString = "'" & Tabelle.Version.Value.Year.ToString.PadLeft(4, "0") & "-" & Tabelle.Version.Value.Month.ToString.PadLeft(2, "0") & "-" & Tabelle.Version.Value.Day.ToString.PadLeft(2, "0") & " " & Tabelle.Version.Value.Hour.ToString.PadLeft(2, "0") & ":" & Tabelle.Version.Value.Minute.ToString.PadLeft(2, "0") & ":" & Tabelle.Version.Value.Second.ToString.PadLeft(2, "0") & "'"
                End If
                ' Only rows whose Version is newer than the table's stored Version are fetched.
                query = $"SELECT * FROM {Datenbank.Query.getTabellenname(Tabelle.DatenbankArt, Tabelle.Name)} WHERE ({Datenbank.Query.getSpaltenname(Tabelle.DatenbankArt, "Version")} > " & DateTimeString & ")"
            End If

            Dim DT = Datenmodel.Query(New Datenbank.Query(query, Tabelle.DatenbankArt))
            If DT Is Nothing Then Exit Sub
            For i = 0 To DT.Rows.Count - 1
                Dim o = Activator.CreateInstance(MyType, Me)
                ' Each row is merged into the map first, so UpdateElement gets the stored
                ' instance, or Nothing when ElementIsCreated rejected the row.
                UpdateElement(createElement(o, DT.Rows(i)))
            Next
        Catch ex As Exception
            Print.Fehler($"Datenmodel -> Datenmaster -> Update: {Tabelle.Name} {ex}")
        End Try

        ' Set even when the update threw and only logged the error.
        komplettGelesen = 2
    End Sub

    ''' <summary>
    ''' Hook for derived classes; it does nothing here.
    ''' </summary>
    Friend Overridable Sub UpdateElement(o As Object)

    End Sub

    Public Overridable Function createElement(o As Object, row As DataRow)
        o = createFromDataRow(o, row)
        ' A derived ElementIsCreated that returns Nothing rejects the row, and nothing is added to
        ' the map.
        o = ElementIsCreated(o, row)
        If o Is Nothing Then Return o
        If o.Id Is Nothing Then
            o.Id = Guid.NewGuid
        End If
        Return addToMap(o)
    End Function

    Public Overridable Function createFromDataRow(o As Object, row As DataRow) As Object


        For Each p In Tabelle.spalten
            ' Old Access tables are read by each column's AccessName instead of its key.
            Dim WertAlsObjekt = getDBItem(row, If(Not Tabelle.AccessAlt, p.Key, p.Value.AccessName), p.Value.type)
            If TypeOf WertAlsObjekt Is DBNull Or WertAlsObjekt Is Nothing Then Continue For

            ' Non-numeric values in DOUBLE_ columns are skipped, which leaves the property at its
            ' current value.
            If p.Value.type Is Datenbank.DatenArt.DOUBLE_ AndAlso Not IsNumeric(WertAlsObjekt) Then Continue For


            ' NurSchreiben columns are never read back into the element.
            If p.Value.NurSchreiben Then Continue For

            If p.Value.ObjectParameter Is Nothing Then

                Dim P1 = MyType.GetProperty(p.Key)
                ' Stammdaten columns hold a key; the element is looked up in the Stammdaten
                ' property of the same name and assigned only when that key is found.
                If p.Value.UUIDArt = UUIDArt.Stammdaten Then
                    Dim stammdatenMapObject = Me.Datenmodel.Stammdaten.GetType().GetProperty(p.Key).GetValue(Me.Datenmodel.Stammdaten).MapObject
                    If stammdatenMapObject.ContainsKey(WertAlsObjekt) Then
                        P1.SetValue(o, stammdatenMapObject(WertAlsObjekt))
                    End If
                Else
                    If p.Value.AccessHatUUID Then
                        P1.SetValue(o, WertAlsObjekt)
                    Else
                        ' On an old Access table, UUID columns hold a plain value that
                        ' GetUUIDfromValue turns into a Guid; elsewhere the value is used as read.
                        P1.SetValue(o, If(p.Value.type Is Datenbank.DatenArt.UUID, If(Not Tabelle.AccessAlt, WertAlsObjekt, GetUUIDfromValue(p.Value.UUIDArt, WertAlsObjekt)), WertAlsObjekt))
                    End If
                End If

            Else

                ' Columns with an ObjectParameter are resolved to the element itself through the
                ' master for their UUIDArt; on a server, a missing master skips the column.
                Dim m = Datenmodel.getObjectByUUIDArt(p.Value.UUIDArt)
                If m Is Nothing Then
                    If Datenmodel.IstServer Then
                        Continue For
                    End If
                End If
                Dim element = m(If(Not Tabelle.AccessAlt, WertAlsObjekt, GetUUIDfromValue(p.Value.UUIDArt, WertAlsObjekt)))

                MyType.GetProperty(p.Key).SetValue(o, element)

            End If

        Next

        Return o
    End Function

    Public Overridable Function addToMap(o As Object)


        ' Returns Nothing and logs an error when the element has no Id or the map isn't bound yet.
        If o?.Id Is Nothing OrElse MapObject Is Nothing Then
            Print.Fehler("Datenmodel -> Datenmaster -> AddToMap: " & Me.GetType().ToString & " O:" & o?.ToString & " MapObject" & MapObject?.ToString)
            Return Nothing
        End If


        ' A known Id keeps the existing instance: the new data is copied into it and all property
        ' change notifications fire, so references held elsewhere stay valid.
        If MapObject.ContainsKey(o.Id) Then
            MapObject(o.Id).CopyFrom(o)
            o = MapObject(o.Id)
            o.OnPropertyChangedAll()
        Else
            MapObject(o.Id) = o
        End If
        ' Raised for both new and merged elements.
        OnMapObjectChanged(o.Id)
        Return o
    End Function

    Protected Overridable Function ElementIsCreated(o As Object, row As DataRow) As Object
        Return o
    End Function


    Protected Function getDBItem(row As DataRow, name As String, Optional Datenart As Datenbank.DatenArt = Nothing) As Object
        Return Stuff.Stuff.getDBItem(row, name, Tabelle, Datenart)
    End Function

    Public Event MapObjectChanged(ID As Guid)
    Friend Overridable Sub OnMapObjectChanged(ID As Guid)
        RaiseEvent MapObjectChanged(ID)
    End Sub

    ''' <summary>
    ''' Default indexer, so master(id) returns the element or Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(id As Guid) As DatenElemetMaster
        Get
            Return GetElement(id)
        End Get
    End Property

    Public ReadOnly Property GetElement(id As Guid) As DatenElemetMaster
        Get
            If MapObject Is Nothing Then
                Print.Fehler("Datenmodel -> DatenMaster -> GetElement: MapObject is Nothing bei " & MyType.ToString)
                Return Nothing
            End If
            ' Unknown ids return Nothing instead of throwing.
            If MapObject.ContainsKey(id) Then
                Return MapObject(id)
            Else
                Return Nothing
            End If
        End Get
    End Property
End Class
