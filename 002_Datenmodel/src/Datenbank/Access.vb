Imports System.Data.OleDb
Imports Microsoft.Win32

Namespace Datenbank
    ''' <summary>
    ''' Access-file backend of SQLMaster. It builds a Jet OLE DB connection string, keeps one
    ''' OleDbConnection per instance, and runs batches of Query objects on it under a lock.
    ''' </summary>
    Public Class Access
        Inherits SQLMaster

        ''' <summary>
        ''' Set once in the constructor. It selects the folder and file name in setConnectionString,
        ''' and Query uses it to decide which queries this instance executes.
        ''' </summary>
        Dim DatenbankArt As DatenbankArt

        Public Sub New(DatenbankArt As DatenbankArt)
            Me.DatenbankArt = DatenbankArt
        End Sub
        Public Property ConnectionString As String

        ''' <summary>
        ''' An explicit path is used verbatim. An empty or whitespace path is derived as base
        ''' folder, then a middle part, then a file name. The middle part is the current client's Id
        ''' folder in the client (Mandanten) version, otherwise "\DataBase\". For example, a
        ''' non-client Access instance yields the per-user application-data folder, then
        ''' "\DataBase\", then the Access file name.
        ''' </summary>
        Public Sub setConnectionString(Optional path As String = "")
            If String.IsNullOrWhiteSpace(path) Then

                Dim pfadBasis As String = If(DatenbankArt = DatenbankArt.AccessAlt, DatenPfad(), IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "FENNETO-Solutions", "ProFlura"))
                Dim pfadZusatz As String = If(Daten.Instance.IstMandantenVersion, "\Mandanten\" & Daten.Instance.Mandanten.AktuellerMandant.Id.ToString & "\", "\DataBase\")
                ' In the client version this overrides the base chosen above, so there
                ' DatenbankArt affects only the file name, not the folder.
                pfadBasis = If(Daten.Instance.IstMandantenVersion, DatenPfad(), pfadBasis)
                Dim pfadDatei As String = If(DatenbankArt = DatenbankArt.AccessAlt, "CotaData.mdb", "ProFlura.mdb")
                path = pfadBasis & pfadZusatz & pfadDatei
            End If

            ' getPfad and getPW later split this string on ';', so a path containing a semicolon
            ' would be cut at that character.
            ConnectionString = String.Format("Provider={0};OLE DB Services=-1;Data Source={1};Jet OLEDB:Database Password=<DB_PASSWORD>", DBProvider, path)
        End Sub

        ''' <summary>
        ''' Resolves the data folder through a chain of fallbacks. It tries the first line of a text
        ''' file in common application data, then the per-user folder if the database file exists
        ''' there, then a registry value, and finally the per-user folder anyway.
        ''' </summary>
        Private Function DatenPfad() As String
            Dim path As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "FENNETO-Solutions", "ProFlura", "Pfad.txt")
            If IO.File.Exists(path) Then
                Using lesen As New IO.StreamReader(path)
                    ' Only the first line counts. An empty file makes ReadLine return Nothing, and
                    ' that Nothing becomes the returned folder.
                    Return lesen.ReadLine()
                End Using
            Else
                ' This file is only probed for existence. The folder two levels above it is what
                ' gets returned.
                Dim dbPath = IO.Path.Combine({Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "FENNETO-Solutions", "ProFlura", "Database", "ProFlura.mdb"})
                If IO.File.Exists(dbPath) Then
                    Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "FENNETO-Solutions", "ProFlura")
                Else
                    Dim pfad As String = Nothing
                    Dim key As RegistryKey = Nothing
                    key = Registry.LocalMachine.OpenSubKey("SOFTWARE\FENNETO_Solutions\ProFlura")
                    If key IsNot Nothing Then pfad = key.GetValue("DatenPfad")
                    If key IsNot Nothing Then key.Close()

                    Try
                        ' The 64-bit registry view is read only when the default view had no key,
                        ' so a 32-bit process can still find a value stored under the 64-bit view.
                        ' Exceptions here are caught, so the lookup falls through to the per-user
                        ' default.
                        If key Is Nothing Then
                            Dim key64 As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry64)
                            If key64 IsNot Nothing Then
                                Dim newSoftKey As RegistryKey = key64.OpenSubKey("SOFTWARE\FENNETO_Solutions\ProFlura", RegistryKeyPermissionCheck.ReadSubTree)
                                If newSoftKey IsNot Nothing Then

                                    pfad = newSoftKey.GetValue("DatenPfad")
                                    newSoftKey.Close()
                                End If
                                key64.Close()
                            End If
                        End If
                    Catch ex As Exception

                    End Try

                    ' A value found in the registry is returned as is, with no check that the
                    ' folder exists.
                    If pfad IsNot Nothing Then
                        Return pfad
                    End If

                    ' This builds the same folder as the earlier existence branch, here by plain
                    ' string concatenation.
                    Dim neuPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\FENNETO-Solutions\ProFlura"

                    Return neuPath
                End If
            End If
        End Function

        ''' <summary>
        ''' Returns the first matching row's Wert converted with CInt, or 0 when no row matches. The
        ''' Finally closes this instance's connection on every path. A non-numeric or DBNull Wert
        ''' makes CInt throw after the close has run.
        ''' </summary>
        Public Function GetBetriebsId() As Integer
            Try
                Dim dt As DataTable = Daten.Instance.Query(New Query("SELECT Wert FROM tblZusatzinfo WHERE KatID = 110011", DatenbankArt.Access), False, False)
                If dt.Rows.Count > 0 Then
                    Return CInt(dt.Rows(0)("Wert"))
                End If
            Finally
                Close()
            End Try
            Return 0
        End Function

        ''' <summary>
        ''' The Jet 4.0 provider, shared by the connection string and by ADOX file creation.
        ''' </summary>
        Dim DBProvider As String = "Microsoft.Jet.OLEDB.4.0"

        ''' <summary>
        ''' The file path comes from the current ConnectionString, so setConnectionString must have
        ''' run first. The connection is closed before deleting so the file is not held open.
        ''' </summary>
        Public Sub DeleteDatabase()
            Dim path As String = getPfad()
            If IO.File.Exists(path) Then
                Close()
                IO.File.Delete(path)
            End If
        End Sub

        ''' <summary>
        ''' Returns True only when a new file was actually created. An already existing file returns
        ''' False, the same as a creation error.
        ''' </summary>
        Public Function CreateDatabase() As Boolean
            If Not DbExist() Then
                Try
                    Dim catalog As ADOX.Catalog = New ADOX.Catalog()
                    ' The creation string holds only the provider and the path taken from
                    ' ConnectionString.
                    catalog.Create($"Provider={DBProvider};Data Source={getPfad()};")
                    catalog = Nothing
                    Threading.Thread.Sleep(1000)
                    Return True
                Catch ex As Exception
                    Print.Fehler("Datenmodel -> Access -> CreateDatabase: Fehler beim Erstellen der Datenbank " & vbCrLf & vbCrLf & ex.Message)
                    Return False
                End Try
            End If
            Return False
        End Function

        ''' <summary>
        ''' Returns False when ConnectionString has no Data Source or Dbq entry, because getPfad
        ''' then gives "".
        ''' </summary>
        Public Function DbExist() As Boolean
            Dim path As String = getPfad()
            If path <> "" Then
                Return IO.File.Exists(path)
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Scans the ';'-separated entries for the first one starting with "Data Source=" or
        ''' "Dbq="; 12 and 4 are the lengths of those prefixes. Matching is case-sensitive, and an
        ''' entry with a leading space does not match. A Nothing ConnectionString throws at Split.
        ''' </summary>
        Function getPfad() As String
            Dim map As String() = Me.ConnectionString.Split(";")
            For Each einstellung In map
                If einstellung.StartsWith("Data Source=") Then
                    Return einstellung.Substring(12)
                ElseIf einstellung.StartsWith("Dbq=") Then
                    Return einstellung.Substring(4)
                End If
            Next
            Return ""
        End Function

        ''' <summary>
        ''' Performs the same scan for the password entry; 28 is the length of "Jet OLEDB:Database
        ''' Password=".
        ''' </summary>
        Public Function getPW() As String
            Dim map As String() = Me.ConnectionString.Split(";")
            For Each einstellung In map
                If einstellung.StartsWith("Jet OLEDB:Database Password=") Then
                    Return einstellung.Substring(28)
                End If
            Next
            Return ""
        End Function

        ''' <summary>
        ''' A single connection shared by Query, Connect and Close. It is opened on demand and stays
        ''' open between Query calls.
        ''' </summary>
        Private connection As OleDbConnection
        Dim isInUse As Boolean = False
        ''' <summary>
        ''' Serialises Query calls on this instance, so only one batch at a time uses the shared
        ''' connection.
        ''' </summary>
        Dim isInUseLock As New Object()
        ''' <summary>
        ''' Returns one entry per executed query: a filled DataTable, an empty DataTable in nonQuery
        ''' mode, or Nothing after an error. Queries with empty text or another DatenbankArt add no
        ''' entry, so indices need not match abfragen. For example, three queries whose second
        ''' targets Mysql give two entries.
        ''' </summary>
        Public Overrides Function Query(abfragen As List(Of Query), Optional nonQuery As Boolean = False, Optional Quiet As Boolean = False) As List(Of DataTable)
            SyncLock isInUseLock
                Dim ret As New List(Of DataTable)

                ' Captured only so the retry log can show the state of the connection from before
                ' the reconnect.
                Dim verbindung As OleDbConnection = Me.connection
                ' After the first failure it retries with about 10 ms pauses. When versuch passes
                ' 10, that is 11 attempts in all, it returns the still empty list. On this path an
                ' empty abfragen makes First throw.
                If Not Connect() Then
                    Dim versuch As Integer = 1
                    Do While True
                        Print.Fehler("Datenmodel -> " & DatenbankArt.ToString & " -> Query: connection.State = " & If(verbindung Is Nothing, "", CStr(verbindung.State)) & " | versuch = " & versuch.ToString & " | erste Query: " & abfragen.First.Befehlstext)
                        Threading.Thread.Sleep(10)
                        If Connect() Then
                            Exit Do
                        Else
                            versuch += 1
                            If versuch > 10 Then
                                Return ret
                            End If
                        End If
                    Loop
                End If


                ' Re-read because Connect may have replaced the connection object.
                verbindung = Me.connection
                For Each abfrage In abfragen
                    ' The ?. also skips Nothing entries in the list.
                    If abfrage?.Befehlstext Is Nothing OrElse abfrage.Befehlstext = "" Then
                        Continue For
                    End If
                    If abfrage.DatenbankArt <> Me.DatenbankArt Then
                        Continue For
                    End If

                    Try
                        Print.DebugAusgabe(abfrage.Befehlstext)
                        Using command As OleDbCommand = New OleDbCommand(abfrage.Befehlstext, verbindung)
                            Dim dt As New DataTable

                            ' nonQuery applies to the whole batch: every query is either executed
                            ' without results or filled into a table, regardless of its
                            ' isUpdateInsert.
                            If nonQuery Then
                                command.ExecuteNonQuery()
                            Else
                                Using Adapter As New OleDbDataAdapter(command)
                                    Adapter.Fill(dt)
                                End Using
                            End If
                            ret.Add(dt)
                        End Using
                    Catch ex As Exception
                        If Not Quiet Then
                            Print.Fehler($"Datenmodel -> {Me.DatenbankArt} -> Query: {abfrage.Befehlstext}{vbCrLf}{ex.Message}")
                        End If
                        ' A Nothing placeholder marks the failed query, and the remaining queries
                        ' of the batch still run.
                        ret.Add(Nothing)
                    End Try
                Next
                Return ret
            End SyncLock
        End Function

        ''' <summary>
        ''' Returns True at once for an open connection. Otherwise it creates and opens a new
        ''' OleDbConnection from ConnectionString, so a closed or broken connection is replaced
        ''' rather than reopened.
        ''' </summary>
        Public Function Connect() As Boolean
            If connection IsNot Nothing AndAlso connection.State = ConnectionState.Open Then
                Return True
            ElseIf ConnectionString Is Nothing Then
                Print.Fehler("Access -> Connect -> ConnectionsString is Nothing")
                Return False
            Else
                Try
#If DEBUG Then
                    connection = New OleDbConnection(ConnectionString)
                    ' Debug builds also write the full connection string to debug output.
                    Diagnostics.Debug.WriteLine(ConnectionString)
                    connection.Open()
                    Return True
#Else
                connection = New OleDbConnection(ConnectionString)
                connection.Open()
                Return True
#End If
                Catch ex As Exception
                    Print.Fehler("Datenmodel -> Access -> Connect: " & ex.ToString)
                    Return False
                End Try
            End If
        End Function


        ''' <summary>
        ''' Only closes the connection; the object stays assigned, so the next Connect sees it not
        ''' open and creates a new one.
        ''' </summary>
        Public Sub Close()
            If connection Is Nothing Then
                Exit Sub
            Else
                Try
                    connection.Close()
                Catch ex As Exception
                    Print.Fehler("Datenmodel -> Access -> Close: " & ex.ToString)
                End Try
            End If
        End Sub
    End Class

    ''' <summary>
    ''' A column type with a general SQL spelling and an Access spelling. The constructors are
    ''' private, so the values come only from the shared instances and VARCHAR.
    ''' </summary>
    Public Class DatenArt

        Public Shared ReadOnly INT As New DatenArt("INT")
        Public Shared ReadOnly UUID As New DatenArt("VARCHAR(36)", "GUID")
        Public Shared ReadOnly BOOL As New DatenArt("TINYINT(1)", "YESNO")
        Public Shared ReadOnly DOUBLE_ As New DatenArt("DOUBLE")
        Public Shared ReadOnly DATETIME As New DatenArt("DATETIME")
        Public Shared ReadOnly LONGTEXT As New DatenArt("LONGTEXT")
        Public Shared ReadOnly KOMPAKTUUID As New DatenArt("BINARY(16)", "CHAR(32)")
        Public Shared ReadOnly MEDIUMBLOB As New DatenArt("MEDIUMBLOB", "LONGBINARY")

        ''' <summary>
        ''' Only this factory sets length; all shared types keep 0. For example, VARCHAR(50) gives
        ''' "VARCHAR(50)" for every backend with length 50.
        ''' </summary>
        Public Shared Function VARCHAR(length As Integer) As DatenArt
            Return New DatenArt("VARCHAR(" & length & ")") With {.length = length}
        End Function

        Private Sub New(Key As String)
            Me.Key = Key
            Me.KeyAccess = Key
        End Sub
        Private Sub New(Key As String, KeyAccess As String)
            Me.Key = Key
            Me.KeyAccess = KeyAccess
        End Sub

        Private Key As String
        Private KeyAccess As String
        Friend length As Integer = 0

        ''' <summary>
        ''' Access and AccessAlt get KeyAccess and all other kinds get Key, so BOOL yields "YESNO"
        ''' for Access and "TINYINT(1)" otherwise.
        ''' </summary>
        Public Function getString(DatenbankArt As DatenbankArt) As String
            Select Case DatenbankArt
                Case DatenbankArt.Access, DatenbankArt.AccessAlt
                    Return KeyAccess
                Case Else
                    Return Key
            End Select
        End Function

        ''' <summary>
        ''' Always the general spelling, never the Access one.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Key
        End Function
    End Class

    ''' <summary>
    ''' SQL text plus the backend it is meant for. Access.Query skips any Query whose DatenbankArt
    ''' differs from its own.
    ''' </summary>
    Public Class Query
        Public Befehlstext As String
        Public DatenbankArt As DatenbankArt
        Public parent As DatenMaster

        ''' <summary>Gleich Befehlstext</summary>
        Public Property Abfrage As String
            Get
                Return Befehlstext
            End Get
            Set(value As String)
                Befehlstext = value
            End Set
        End Property
        ''' <summary>Gleich Befehlstext</summary>
        Public Property kommando As String
            Get
                Return Befehlstext
            End Get
            Set(value As String)
                Befehlstext = value
            End Set
        End Property

        ''' <summary>
        ''' The default backend is Mysql, so Access callers must pass DatenbankArt. A Nothing Query
        ''' throws at Length.
        ''' </summary>
        Public Sub New(Query As String, Optional DatenbankArt As DatenbankArt = DatenbankArt.Mysql, Optional parent As DatenMaster = Nothing, Optional join As Boolean = False)
            Me.Befehlstext = Query
            Me.DatenbankArt = DatenbankArt
            Me.parent = parent
            Me._join = join

            ' Text shorter than six characters leaves isUpdateInsert False.
            If Query.Length < 6 Then
                Exit Sub
            End If

            ' Only the first six characters are compared after upper-casing, so leading whitespace
            ' makes isUpdateInsert False.
            Dim begin As String = Query.Substring(0, 6).ToUpper
            _isUpdateInsert = begin = "INSERT" OrElse begin = "UPDATE" OrElse begin = "DELETE"
        End Sub

        ''' <summary>
        ''' Access wraps the name in brackets and other backends in backticks, so Kunde becomes
        ''' "[Kunde]" or "`Kunde`". The name itself is not escaped.
        ''' </summary>
        Public Shared Function getTabellenname(DatenbankArt As DatenbankArt, name As String) As String
            Select Case DatenbankArt
                Case DatenbankArt.Access, DatenbankArt.AccessAlt
                    Return $"[{name}]"
                Case Else
                    Return $"`{name}`"
            End Select
        End Function
        Public Shared Function getSpaltenname(DatenbankArt As DatenbankArt, name As String) As String
            Select Case DatenbankArt
                Case DatenbankArt.Access, DatenbankArt.AccessAlt
                    Return $"[{name}]"
                Case Else
                    Return $"`{name}`"
            End Select
        End Function
        ''' <summary>
        ''' Access gets the Guid in braces inside quotes, '{...}'; other backends get it in plain
        ''' quotes.
        ''' </summary>
        Public Shared Function getIdColumn(DatenbankArt As DatenbankArt, Id As Guid) As String
            Select Case DatenbankArt
                Case DatenbankArt.Access, DatenbankArt.AccessAlt
                    Return $"'{{{Id.ToString}}}'"
                Case Else
                    Return $"'{Id}'"
            End Select
        End Function
        ''' <summary>
        ''' Reads the property named like the column by reflection and turns it into a value ready
        ''' for SQL text. The checks run in order, and the first match decides the result.
        ''' </summary>
        Public Shared Function getValue(spalte As Spalte, element As DatenElemetMaster) As Object
            Dim wert As Object = element.GetType.GetProperty(spalte.Name).GetValue(element)
            ' Enums are tested before Nothing and are returned as their Integer value.
            If TypeOf wert Is [Enum] Then
                Return CInt(wert)
            ElseIf wert Is Nothing Then
                Return Nothing
            ElseIf spalte.type.getString(element.Tabelle.DatenbankArt) = "VARCHAR(1)" AndAlso wert = "" & Chr(0) Then
                Return Nothing
            ElseIf spalte.ObjectParameter Is Nothing Then
                ' Master-data elements are stored by their Id.
                If TypeOf wert Is Stammdaten.StammdatenMaster.StammdatenElement OrElse TypeOf wert Is Stammdaten.StammdatenMasterString.StammdatenElementString Then
                    Return wert.Id
                ElseIf spalte.type Is DatenArt.DATETIME AndAlso TypeOf wert Is Integer Then
                    Return Nothing
                ElseIf spalte.type Is DatenArt.DATETIME Then
                    ' Builds year-month-day hour:minute:second with each part zero-padded to 4 or
                    ' 2 digits, independent of the current culture.
                    Return wert.Year.ToString().PadLeft(4, "0"c) & "-" & wert.Month.ToString().PadLeft(2, "0"c) & "-" & wert.Day.ToString().PadLeft(2, "0"c) & " " & wert.Hour.ToString().PadLeft(2, "0"c) & ":" & wert.Minute.ToString().PadLeft(2, "0"c) & ":" & wert.Second.ToString().PadLeft(2, "0"c)
                ElseIf element.Tabelle.DatenbankArt <> DatenbankArt.Access AndAlso element.Tabelle.DatenbankArt <> DatenbankArt.AccessAlt AndAlso spalte.type Is DatenArt.DOUBLE_ Then
                    ' Non-Access backends only: a decimal comma becomes a point, so "3,5" is
                    ' written as "3.5". Access receives the value unchanged.
                    Return wert.ToString.Replace(",", ".")
                ElseIf TypeOf wert Is String Then
                    ' Single quotes become acute accents so the value cannot end a quoted SQL
                    ' literal.
                    If wert.Contains("'") Then
                        wert = wert.Replace("'", "´")
                    End If
                    ' Truncates to the type's length except for LONGTEXT. For types other than
                    ' VARCHAR that length is 0, so any non-empty string there becomes "".
                    If wert.Length > spalte.type.length AndAlso spalte.type IsNot DatenArt.LONGTEXT Then
                        wert = wert.Substring(0, spalte.type.length)
                    End If
                    ' Backslashes are doubled only for non-Access backends, because MySQL string
                    ' literals treat backslash as an escape character.
                    If wert.Contains("\") AndAlso element.Tabelle.DatenbankArt <> DatenbankArt.Access AndAlso element.Tabelle.DatenbankArt <> DatenbankArt.AccessAlt Then
                        wert = wert.Replace("\", "\\")
                    End If
                    Return wert
                ElseIf spalte.type Is DatenArt.MEDIUMBLOB Then
                    ' Bytes become a hex literal such as 0x0A1B, and an empty array becomes "''".
                    Dim hexString As String = BitConverter.ToString(CType(wert, Byte())).Replace("-", "")
                    If hexString.Length = 0 Then
                        Return "''"
                    Else
                        Return $"0x{hexString}"
                    End If
                ElseIf TypeOf wert Is Guid Then
                    ' Access receives the Guid in braces, other backends receive it plain.
                    If element.Tabelle.DatenbankArt <> DatenbankArt.Access AndAlso element.Tabelle.DatenbankArt <> DatenbankArt.AccessAlt Then
                        Return wert.ToString
                    Else
                        Return "{" & wert.ToString & "}"
                    End If
                Else
                    Return wert
                End If
            Else
                ' With ObjectParameter set, the named property of the object is stored as is,
                ' skipping all conversions above.
                Return wert.GetType.GetProperty(spalte.ObjectParameter).GetValue(wert)
            End If
        End Function

        Public ReadOnly Property isUpdateInsert As Boolean
        Public ReadOnly Property join As Boolean
    End Class
    ''' <summary>
    ''' Assembles a SELECT over one table with optional LEFT JOINs and an optional WHERE clause.
    ''' </summary>
    Public Class Querybuilder
        Public where As String
        Public join As List(Of QueryJoin)

        Public Sub New(Optional where As String = "", Optional join As List(Of QueryJoin) = Nothing)
            Me.where = where
            Me.join = If(join Is Nothing, New List(Of QueryJoin), join)
        End Sub

        Public Function createQuery(tabelle As String) As Query
            Dim sql As String = "SELECT "
            ' For example, table "a" with one join on table "b" gives "SELECT a.*, b.* FROM a LEFT
            ' JOIN b ON <vergleich>".
            If join.Count = 0 Then
                sql &= "*"
            Else
                sql &= $"{tabelle}.*, "
                For Each entry In join
                    sql &= $"{entry.parent.Tabelle.Name}.*, "
                Next
                ' Count() counts the string's characters, so this removes the trailing ", ".
                sql = sql.Substring(0, sql.Count() - 2)
            End If
            sql &= $" FROM {tabelle}"
            For Each entry In join
                sql &= $" LEFT JOIN {entry.parent.Tabelle.Name} ON {entry.vergleich}"
            Next

            ' A Nothing where compares equal to "" in VB, so it also omits the WHERE clause. The
            ' text is inserted unchanged.
            If where <> "" Then
                sql &= $" WHERE {where}"
            End If

            ' Always tagged Mysql with table names left unquoted. The join flag is True as soon as
            ' any join exists.
            Return New Query(sql, DatenbankArt.Mysql, Nothing, join.Count > 0)

        End Function

        Public Sub createElement()

        End Sub
    End Class
    ''' <summary>
    ''' parent supplies the joined table's name, and vergleich is the raw ON condition that
    ''' createQuery inserts unchanged.
    ''' </summary>
    Public Class QueryJoin
        Public parent As DatenMaster
        Public vergleich As String
        Public reihenfolge As Reihenfolge

        Public Sub New(parent As DatenMaster, vergleich As String, Optional reihenfolge As Reihenfolge = Reihenfolge.zuerst)
            Me.parent = parent
            Me.vergleich = vergleich
            Me.reihenfolge = reihenfolge
        End Sub
    End Class
    ''' <summary>
    ''' Base contract: take a batch of queries with nonQuery and Quiet switches and return the
    ''' resulting tables.
    ''' </summary>
    Public MustInherit Class SQLMaster
        Public MustOverride Overloads Function Query(abfragen As List(Of Query), Optional nonQuery As Boolean = False, Optional Quiet As Boolean = False) As List(Of DataTable)
    End Class
End Namespace
