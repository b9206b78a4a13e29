Namespace Datenbank
Partial Public Class Tabelle
	Inherits DatenElemetMaster
	''' <summary>
	''' Keyed by column name; the constructor copies each key into Spalte.Name so key and name
	''' always match.
	''' </summary>
	Public spalten As Dictionary(Of String, Spalte)
	Public Property Name As String
	Public AccessName As String
	Public Property Reihung As Integer
	Public DatenbankArt As DatenbankArt

#Region "Nicht Gespeichert"


	''' <summary>
	''' An unset DatenbankArt, the enum default, is treated the same as AccessAlt.
	''' </summary>
	Public ReadOnly Property AccessAlt As Boolean
		Get
			Return DatenbankArt = DatenbankArt.AccessAlt OrElse DatenbankArt = Nothing
		End Get
	End Property

#End Region
	''' <summary>
	''' Datenmodel is resolved from the argument, then the parent's model, then Daten.Instance(0).
	''' Reihung is drawn from a counter on Datenmodel.Tabellen that increments for each constructed
	''' table, so it reflects construction order.
	''' </summary>
	Public Sub New(dataParent As DatenMaster, tabName As String, AccessName As String, spalten As Dictionary(Of String, Spalte), Optional kurz As Boolean = False, Optional Datenmodel As Daten = Nothing)
		If Datenmodel Is Nothing Then Datenmodel = If(dataParent Is Nothing, Nothing, dataParent.Datenmodel)
		If Datenmodel Is Nothing Then Datenmodel = Daten.Instance(0)
		Me.Datenmodel = Datenmodel
		If Me.Datenmodel.IstServer Then DatenbankArt = Datenbank.DatenbankArt.Mysql
		Me.dataParent = dataParent
		If kurz = False Then
			' A caller-supplied Version column is reported and then overwritten by the DATETIME
			' column defaulting to NOW().
			If spalten.ContainsKey("Version") Then Print.Fehler("DatenMaster -> Tabelle -> New(): Es Darf keine Spalte mit dem Namen 'Version' geben, da dieser bereits belegt ist")
			If spalten.ContainsKey("geloescht") = False Then spalten.Add("geloescht", New Spalte("", DatenArt.BOOL))
			spalten("Version") = New Spalte("", DatenArt.DATETIME)
			spalten("Version").StandardWert = "NOW()"
		End If
		For Each kvp In spalten
			kvp.Value.Name = kvp.Key
			' A column named id in any letter case is forced NOT NULL; create also makes it the
			' primary key.
			If kvp.Key.ToLower = "id" Then kvp.Value.notNull = True
		Next
		Me.spalten = spalten
		Name = tabName.ToLower :
		Me.AccessName = AccessName :
		With Datenmodel.Tabellen
			Me.parent = Datenmodel.Tabellen
			Reihung = .Reihung : .Reihung += 1
			' An empty name or versionsliste still consumes a Reihung but is neither added to the
			' map nor created.
			If tabName = "" OrElse tabName = "versionsliste" Then Exit Sub
			.addToMap(Me)
		End With
		' The schema is built only when not running as server and only for a set DatenbankArt
		' other than AccessAlt.
		If DatenbankArt <> DatenbankArt.AccessAlt AndAlso DatenbankArt <> Nothing AndAlso Datenmodel.IstServer = False Then create()
	End Sub
	Public Sub New(dataParent As DatenMaster)
		Datenmodel = dataParent.Datenmodel
	End Sub
#Region "Create"
	Public Sub createOrDrop()
		If Datenmodel.IstServer Then Exit Sub
		' The drop runs quietly as a nonQuery, so a missing table is no error. The Access variants
		' pause 100 ms before recreating.
		Datenmodel.Query(New Query("DROP TABLE " & Name, DatenbankArt, Nothing, False), True, True)
		If DatenbankArt = Datenbank.DatenbankArt.Access Or DatenbankArt = Datenbank.DatenbankArt.AccessAlt Then Threading.Thread.Sleep(100)
		create()
	End Sub

	''' <summary>
	''' Probes the table first. Access selects a row that cannot match, to get the columns without
	''' data, and MySQL uses SHOW COLUMNS, with one row per column, the name at 0 and the type at 1.
	''' A Nothing result is taken to mean the table is missing.
	''' </summary>
	Public Sub create()
		If Datenmodel.IstServer Then Exit Sub
		If DatenbankArt = Nothing Then Print.Fehler("Datenmodel -> Datenbak -> Tabelle -> create(): keine DatenbankArt bei " & Name & " -> " & If(dataParent Is Nothing, "", dataParent.ToString)) : Exit Sub
		Dim abfrage As String
		If DatenbankArt = Datenbank.DatenbankArt.Access OrElse DatenbankArt = Datenbank.DatenbankArt.AccessAlt Then
			abfrage = String.Format("SELECT * FROM {0} WHERE ", Query.getTabellenname(DatenbankArt, Name)) & If(Name = "trackingpunkt", "Zeitpunkt=-5", "Id='{AAAAAAAA-AAAA-AAAA-AAAA-AAAAAAAAAAAA}'")
		Else
			abfrage = "SHOW COLUMNS FROM " & Name
		End If
		Dim dt As DataTable = Datenmodel.Query(New Query(abfrage, DatenbankArt, Nothing, False), False, True)
		If dt Is Nothing Then
			' Each column adds "name type [NOT ]NULL[ DEFAULT x][ PRIMARY KEY], ", and the final
			' ", " is cut before ")". Defaults are left out for Access.
			Dim q As New Query(String.Format("CREATE TABLE {0} (", Query.getTabellenname(DatenbankArt, Name)), DatenbankArt, Nothing, False)
			For Each kvp In spalten
				q.Befehlstext &= String.Format("{0} {1} {2}NULL{3}{4}, ", Query.getSpaltenname(DatenbankArt, kvp.Value.Name), kvp.Value.type.getString(DatenbankArt), If(kvp.Value.notNull, "NOT ", ""), If(kvp.Value.StandardWert Is Nothing OrElse DatenbankArt = Datenbank.DatenbankArt.Access OrElse DatenbankArt = Datenbank.DatenbankArt.AccessAlt, "", String.Format(" DEFAULT {0}", kvp.Value.StandardWert)), If(kvp.Value.Name.ToLower = "id", " PRIMARY KEY", ""))
			Next
			q.Befehlstext = q.Befehlstext.Substring(0, q.Befehlstext.Length - 2) & ")"
			Datenmodel.Query(q, True)
			If DatenbankArt = Datenbank.DatenbankArt.Access OrElse DatenbankArt = Datenbank.DatenbankArt.AccessAlt Then Threading.Thread.Sleep(100)
		Else
			' For Access only presence is checked, so a found column never counts as changed.
			' MySQL also compares type strings ignoring case and accepts "int(11)" for INT.
			For Each kvp In spalten
				Dim spalteFehlt = True
				Dim typGeaendert = True
				If DatenbankArt = Datenbank.DatenbankArt.Access OrElse DatenbankArt = Datenbank.DatenbankArt.AccessAlt Then
					For Each col As DataColumn In dt.Columns
						If kvp.Key = col.ColumnName Then
							spalteFehlt = False
							typGeaendert = False
						End If
					Next
				Else
					For Each dr As DataRow In dt.Rows
						If kvp.Key = dr(0) Then
							spalteFehlt = False
							If kvp.Value.type.getString(DatenbankArt).ToLower = dr(1).ToString.ToLower Then
								typGeaendert = False
							End If
							If kvp.Value.type Is DatenArt.INT AndAlso dr(1).ToString.ToLower = "int(11)" Then
								typGeaendert = False
							End If
						End If
					Next
				End If
				' A missing column gets ADD COLUMN, and a changed type gets MODIFY COLUMN on MySQL
				' or ALTER COLUMN on Access. Database columns absent from spalten are left alone.
				If spalteFehlt OrElse typGeaendert Then
					Dim arg = If(DatenbankArt = Datenbank.DatenbankArt.Access OrElse DatenbankArt = Datenbank.DatenbankArt.AccessAlt, "ALTER COLUMN", "MODIFY COLUMN")
					If spalteFehlt Then arg = "ADD COLUMN"
					Datenmodel.Query(New Query("ALTER TABLE " & Query.getTabellenname(DatenbankArt, Name) & " " & arg & " " & Query.getSpaltenname(DatenbankArt, kvp.Value.Name) & " " & kvp.Value.type.getString(DatenbankArt) & " " & If(kvp.Value.notNull, "NOT ", "") & "NULL" & If(kvp.Value.StandardWert Is Nothing OrElse DatenbankArt = Datenbank.DatenbankArt.Access OrElse DatenbankArt = Datenbank.DatenbankArt.AccessAlt, "", " DEFAULT " & kvp.Value.StandardWert), DatenbankArt, Nothing, False), True)
				End If
			Next
		End If
	End Sub
#End Region
	''' <summary>
	''' Builds a comma-separated list of column names in dictionary order, e.g. "a, b". It expects
	''' at least one column, since cutting the final ", " from an empty string throws.
	''' </summary>
	Public Function getSpaltenString() As String
		Dim abfrage As String = ""
		For Each kvp In spalten
			abfrage &= String.Format("{0}, ", Query.getSpaltenname(DatenbankArt, kvp.Value.Name))
		Next
		Return abfrage.Substring(0, abfrage.Length - 2)
	End Function

	Public Property dataParent As DatenMaster
End Class
End Namespace
