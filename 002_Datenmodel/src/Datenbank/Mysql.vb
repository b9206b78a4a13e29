Imports MySql.Data.MySqlClient
Namespace Datenbank

''' <summary>
''' Wraps one MySQL connection for a DatenbankArt and betrieb. Server, user, password and schema
''' fall back to defaults computed from betrieb when not supplied, and Query moves to a second
''' connection built by From when this one is busy.
''' </summary>
Public Class Mysql
	Inherits SQLMaster
	Dim DatenbankArt As DatenbankArt
	Dim Conn As MySqlConnection
	Dim _User As String = Nothing
	Dim _Passwort As String = Nothing
	Dim _Server As String = Nothing
	Dim _Schema As String = Nothing
	''' <summary>
	''' _isInUse marks that a Query currently owns Conn. It is tested and set under _isInUseLock so
	''' only one caller can claim it, while the release at the end of Query happens outside the
	''' lock.
	''' </summary>
	Dim _isInUse As Boolean = False
	Dim _isInUseLock As New Object
	Public betrieb As Integer = 0

	Sub New(DatenbankArt As DatenbankArt, betrieb As Integer, Optional Server As String = Nothing, Optional User As String = Nothing, Optional Passwort As String = Nothing, Optional Schema As String = Nothing)
		Me.DatenbankArt = DatenbankArt
		Me.betrieb = betrieb
		_Server = Server
		_User = User
		_Passwort = Passwort
		_Schema = Schema
	End Sub

	''' <summary>
	''' Copies the settings field by field, bypassing the property setters that decrypt, and opens
	''' the copy at once. Query uses it so a concurrent call runs on its own connection.
	''' </summary>
	Public Shared Function From(alt As Mysql) As Mysql
		Dim neu As New Mysql(alt.DatenbankArt, alt.betrieb)
		neu._Server = alt._Server
		neu._User = alt._User
		neu._Passwort = alt._Passwort
		neu._Schema = alt._Schema
		neu.Connect()
		Return neu
	End Function

	''' <summary>
	''' The setter expects an encrypted value and stores it decrypted. The getter encrypts again,
	''' except for DatenbankArt.Mysql, where it returns an empty string.
	''' </summary>
	Public Property Server As String
		Set(value As String)
			_Server = New Stuff.AES().Entschluesseln(value)
		End Set
		Get
			Return If(DatenbankArt = DatenbankArt.Mysql, "", New Stuff.AES().Verschluesseln(_Server))
		End Get
	End Property
	''' <summary>
	''' Opens and closes a throwaway connection to a fixed host; any exception yields False.
	''' </summary>
	Shared Function testAWSPort() As Boolean
		Dim Conn As New MySqlConnection("server=cloud-db.example;" & "uid=test;" & "pwd=<PASSWORD>;")
		Try
			Conn.Open()
			Conn.Close()
			Return True
		Catch ex As Exception
			If Conn Is Nothing Then
			Else
				Conn.Close()
			End If
			Return False
		End Try
	End Function
	Public Property User As String
		Set(value As String)
			_User = New Stuff.AES().Entschluesseln(value)
		End Set
		Get
			Return If(DatenbankArt = DatenbankArt.Mysql, "", New Stuff.AES().Verschluesseln(_User))
		End Get
	End Property

	Public Property Passwort As String
		Set(value As String)
			_Passwort = New Stuff.AES().Entschluesseln(value)
		End Set
		Get
			Return If(DatenbankArt = DatenbankArt.Mysql, "", New Stuff.AES().Verschluesseln(_Passwort))
		End Get
	End Property

	''' <summary>
	''' MysqlGlobal always uses a fixed account. Otherwise an explicit _User wins, else the name
	''' comes from betrieb, e.g. betrieb 7 gives "app_7t3".
	''' </summary>
	Private Function GetUsername() As String
		If DatenbankArt = Datenbank.DatenbankArt.MysqlGlobal Then Return "app_global"
		Return If(_User Is Nothing, $"app_{betrieb}t3", _User)
	End Function

	Private Function GetPW() As String
		If DatenbankArt = Datenbank.DatenbankArt.MysqlGlobal Then Return "<PASSWORD>"
		' Without an explicit password, one is computed arithmetically from betrieb and rounded to
		' a whole-number string.
		Return If(_Passwort Is Nothing, Math.Round(((betrieb + 62548) * 5266 - 395 - betrieb) / 5487).ToString, _Passwort)
	End Function

	Friend Function GetServername() As String
		If Not String.IsNullOrWhiteSpace(_Server) Then Return _Server
		Return "mysql.dbhost.example"
	End Function

	''' <summary>
	''' Precedence is the fixed MysqlGlobal schema, then an explicit _Schema, then a name built from
	''' betrieb whose pattern depends on whether the default host is used, e.g. betrieb 7 gives
	''' "DorreTec_7t3" on the default host and "DB7" elsewhere.
	''' </summary>
	Function GetSchema() As String
		If DatenbankArt = Datenbank.DatenbankArt.MysqlGlobal Then Return "dorretec_global"
		If _Schema IsNot Nothing Then Return _Schema
		Return If(GetServername() = "mysql.dbhost.example", $"DorreTec_{betrieb}t3", $"DB{betrieb}")
	End Function

	''' <summary>
	''' Returns True at once if Conn is already open; otherwise it rebuilds the connection from the
	''' Get helpers. With testConnection, failures are returned instead of logged: False for a
	''' MySqlException or an "Access denied" schema error, Nothing for any other schema error.
	''' ohneSchema stops after login without selecting a schema.
	''' </summary>
	Function Connect(Optional testConnection As Boolean = False, Optional ohneSchema As Boolean = False) As Boolean?
		If Conn IsNot Nothing Then If Conn.State = ConnectionState.Open Then Return True

		' Releases a previous connection that is not open before Conn is replaced.
		Close()

		Dim connStr = "server=" & GetServername() & ";uid=" & GetUsername() & ";pwd=" & GetPW() & ";"

		Conn = New MySqlConnection(connStr)
		Try
			Conn.Open()
			If ohneSchema Then Return True
			Try
				Conn.ChangeDatabase(GetSchema())
			Catch ex As Exception
				If testConnection Then
					Close()
					If ex.Message.StartsWith("Access denied") Then Return False
					Return Nothing
				End If
				' Outside test mode the schema switch is tried a second time; if it throws a
				' MySqlException again, the outer Catch logs it and the method returns False.
				Conn.ChangeDatabase(GetSchema())
			End Try
			Return True
		Catch mysqlEx As MySqlException
			If testConnection Then Return False

			Close()
			Print.Fehler("Datenmodel -> " & DatenbankArt.ToString & " -> Connect: " & mysqlEx.ToString)
		End Try
		Return False
	End Function

	''' <summary>
	''' Lists tables with SHOW TABLES and drops each one in a single batched nonQuery. It does
	''' nothing unless the listing produced exactly one result table.
	''' </summary>
	Sub DeleteDatabase()
		Print.Log("Datenmodel -> Mysql -> DeleteDatabase: Mysql Datenbank wird gelöscht", Nothing)
		Dim dt = Query(New List(Of Query) From {New Query("SHOW TABLES", DatenbankArt, Nothing, False)})
		Dim liste As New List(Of Query)
		If dt.Count <> 1 Then Exit Sub
		For Each dr In dt(0).Rows
			liste.Add(New Query("DROP TABLE " & dr(0), DatenbankArt, Nothing, False))
		Next
		Query(liste, True)
	End Sub


	''' <summary>
	''' A test connect whose result is Nothing collapses to False, so only a successful schema
	''' switch counts as existing.
	''' </summary>
	Function DatabaseExist() As Boolean
		Return Connect(True).GetValueOrDefault()
	End Function

	''' <summary>
	''' Null or empty text counts as success without touching the connection; failures return False
	''' and are logged unless Quiet.
	''' </summary>
	Private Function ExecuteNonQuery(query As String, Quiet As Boolean) As Boolean
		If query Is Nothing OrElse query = "" Then Return True
		Dim cmd As New MySqlCommand(query, Conn)
		Try
			cmd.ExecuteNonQuery()
			cmd.Dispose()
			Return True
		Catch ex As Exception
			If Not Quiet Then
				Print.Fehler($"Datenmodel -> {DatenbankArt} -> ExecuteNonQuery: {ex}")
				Print.Fehler(query)

			End If
			cmd?.Dispose()
			Return False
		End Try
	End Function

	Overloads Function Query(abfrage As String, Optional join As Boolean = False, Optional nonQuery As Boolean = False, Optional Quiet As Boolean = False) As DataTable
		Return Query(New Query(abfrage, DatenbankArt, Nothing, join), nonQuery, Quiet)
	End Function
	''' <summary>
	''' A failed nonQuery gives Nothing and a successful one an empty DataTable. A select that
	''' failed, was skipped or could not connect also gives Nothing.
	''' </summary>
	Overloads Function Query(abfrage As Query, Optional nonQuery As Boolean = False, Optional Quiet As Boolean = False) As DataTable
		Dim ret = Query(New List(Of Query) From {abfrage}, nonQuery, Quiet)
		If ret Is Nothing Then Return Nothing
		If ret.Count > 0 Then Return ret.First
		If nonQuery Then
			Return New DataTable
		Else
			Return Nothing
		End If
	End Function
	''' <summary>
	''' Queries whose DatenbankArt differs from this instance's are skipped, and failed ones add no
	''' table, so the returned list can be shorter than abfragen and its positions need not match.
	''' </summary>
	Public Overrides Function Query(abfragen As List(Of Query), Optional nonQuery As Boolean = False, Optional Quiet As Boolean = False) As List(Of DataTable)
		Dim isInUse = False
		SyncLock _isInUseLock
			If _isInUse Then
				isInUse = True
			Else
				_isInUse = True
			End If
		End SyncLock
		' When Conn is busy, the whole batch runs on a fresh copy from From, which is closed
		' afterwards.
		If isInUse Then
			Dim cli = From(Me)
			Dim ret = cli.Query(abfragen, nonQuery, Quiet)
			cli.Close()
			Return ret
		End If
		Dim liste As New List(Of DataTable)
		' A failed connect releases the claim and returns an empty list.
		If Not Connect() Then : _isInUse = False : Return liste : End If
		' In nonQuery mode every matching statement is followed by ";" and joined into one
		' command, e.g. "A;B;". The result is an empty list on success and Nothing on failure,
		' with no per-statement result.
		If nonQuery Then
			Dim sb As New Text.StringBuilder
			For i = 0 To abfragen.Count - 1
				If abfragen(i)?.DatenbankArt = DatenbankArt Then sb.Append(abfragen(i).Befehlstext & ";")
			Next
			If Not ExecuteNonQuery(sb.ToString, Quiet) Then liste = Nothing
			_isInUse = False
			Return liste
		End If
		For Each abfrage In abfragen
			If abfrage Is Nothing OrElse abfrage.Befehlstext = "" Then Continue For
			If abfrage.DatenbankArt <> DatenbankArt Then Continue For
			Dim cmdMysql As MySqlCommand = Nothing
			Dim cMysql As MySqlDataReader = Nothing
			Dim dt As DataTable = Nothing
			Try
				cmdMysql = New MySqlCommand(abfrage.Befehlstext, Conn)
				cMysql = cmdMysql.ExecuteReader
				' Update and insert queries run through the reader only to execute; Finally still
				' closes it, and no table is added.
				If abfrage.isUpdateInsert Then Continue For
				Dim rd = cMysql.GetSchemaTable()
				dt = New DataTable
				' typen holds one conversion code per column, taken once from the schema, so
				' reading rows only switches on an integer.
				Dim typen(rd.Rows.Count) As Integer

				For i = 0 To rd.Rows.Count - 1
					Dim typ = CType(rd.Rows(i)(11), Type)
					' Field 11 of the schema row gives the column type. In join mode the name is
					' prefixed with field 10 and a dot, which keeps equal column names from
					' different tables apart.
					dt.Columns.Add(If(abfrage.join, $"{rd.Rows(i)(10)}.{rd.Rows(i)(0)}", rd.Rows(i)(0)), typ)

					Select Case typ
						Case GetType(String)
							typen(i) = 1
						Case GetType(Integer)
							typen(i) = 2
						Case GetType(Boolean)
							typen(i) = 3
						Case GetType(Double)
							typen(i) = 4
						Case GetType(Date)
							typen(i) = 5
						Case GetType(Long)
							typen(i) = 6
						Case GetType(Byte())
							typen(i) = 7
						Case GetType(ULong)
							typen(i) = 8
						' An unknown type is logged and its code stays 0, so that column is left
						' unset in every row.
						Case Else
							Print.Fehler("Datenmodel -> " & DatenbankArt.ToString & " -> Query: Datentyp nicht vorhanden")
					End Select
				Next
				While cMysql.Read()
					Dim dr = dt.NewRow()
					For i = 0 To rd.Rows.Count - 1
						Dim add = cMysql.GetValue(i)

						' DBNull becomes Nothing through the nullable local, so SetField stores a
						' database null; other values are converted to the column type.
						Select Case typen(i)
							Case 1
								Dim v As String = Nothing
								If TypeOf add IsNot DBNull Then v = CStr(add)
								dr.SetField(i, v)
							Case 2
								Dim v As Integer? = Nothing
								If TypeOf add IsNot DBNull Then v = CInt(add)
								dr.SetField(i, v)
							Case 3
								Dim v As Boolean? = Nothing
								If TypeOf add IsNot DBNull Then v = CBool(add)
								dr.SetField(i, v)
							Case 4
								Dim v As Double? = Nothing
								If TypeOf add IsNot DBNull Then v = CDbl(add)
								dr.SetField(i, v)
							Case 5
								Dim v As Date? = Nothing
								If TypeOf add IsNot DBNull Then v = CDate(add)
								dr.SetField(i, v)
							Case 6
								Dim v As Long? = Nothing
								If TypeOf add IsNot DBNull Then v = CLng(add)
								dr.SetField(i, v)
							Case 7
								Dim v As Byte() = Nothing
								If TypeOf add IsNot DBNull Then v = add
								dr.SetField(i, v)

							Case 8
								Dim v As ULong? = Nothing
								If TypeOf add IsNot DBNull Then v = CULng(add)
								dr.SetField(i, v)
							Case Else
								Print.Fehler("Datenmodel -> " & DatenbankArt.ToString & " -> Query: Datentyp nicht vorhanden")
						End Select
					Next
					dt.Rows.Add(dr)
				End While
				liste.Add(dt)
			Catch ex As Exception
				If Not Quiet Then
					Print.Fehler("Datenmodel -> " & DatenbankArt.ToString & " -> Query: " & ex.ToString)
					Print.Fehler(abfrage.Befehlstext)
					Print.Fehler(ex.Message)
					Print.Fehler(ex.StackTrace)
					' For these two driver messages the whole batch runs again. Because _isInUse
					' is still set, the recursive call goes through From onto a new connection,
					' and its result replaces everything gathered so far.
					If ex.Message = "There is already an open DataReader associated with this Connection which must be closed first." Then
						Print.Fehler("Versuche erneut 1")
						Dim erneut = Query(abfragen, nonQuery, Quiet)
						_isInUse = False
						Return erneut
					ElseIf ex.Message = "Fatal error encountered during command execution." Then
						Print.Fehler("Versuche erneut 2")
						Dim erneut = Query(abfragen, nonQuery, Quiet)
						_isInUse = False
						Return erneut
					End If
				End If
			Finally
				' The reader and command are released here on every path, including the Continue
				' For for update and insert queries.
				If cMysql Is Nothing Then

				Else
					cMysql.Close()
				End If
				cMysql?.Dispose()
				cmdMysql?.Dispose()

			End Try
		Next
		_isInUse = False
		Return liste
	End Function

	Public Property LadeFehler As Boolean

	''' <summary>
	''' Errors while closing are logged, not thrown. Conn stays assigned, and Connect replaces it on
	''' the next open.
	''' </summary>
	Sub Close()
		If Conn Is Nothing Then Exit Sub
		Try
			Conn?.Close()
		Catch ex As Exception
			Print.Fehler("Datenmodel -> " & DatenbankArt.ToString & " -> Close: " & ex.ToString)
		End Try
	End Sub

End Class

End Namespace
