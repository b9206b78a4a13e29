Imports MySql.Data.MySqlClient
Imports Datenmodel.Datenbank

Namespace Stuff
Public Module Stuff

	Public Function round(d As Double?, Optional stellen As Integer = 3) As String
		If Not d.HasValue Then Return ""
		Dim dd As Double = d.Value
		Return Math.Round(dd, stellen).ToString
	End Function

	Public Function toInt(s As Object) As Integer?
		If s Is Nothing Then Return Nothing
		Dim i As Integer = 0
		Dim int As Boolean = Integer.TryParse(s.ToString, i)
		Return If(int, i, 0)
	End Function

	Public Function StringToDouble(value As String) As Double
		Return Double.Parse(value, Globalization.CultureInfo.InvariantCulture)
	End Function

	Public Function timestampToDateTime(timestamp As Integer) As DateTime
		Dim timeStart As New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)
		Dim ret As DateTime = timeStart
		ret = ret.AddSeconds(CDbl(timestamp))
		Return ret.ToUniversalTime
	End Function

	Public Function DateTimeToTimestamp(time As DateTime) As Integer
		Dim stmp As TimeSpan = time.ToUniversalTime - New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)
		Return CInt(stmp.TotalSeconds)
	End Function

	'' <summary>
	'' Erstellt aus einem Objekt der Anwendung ein DB verträglichen Wert
	'' </summary>
	'' <param name="o">Anwendungswert</param>
	'' <param name="spalte">Spaltenbeschreibung , Parameter nutzung</param>
	'' <param name="DBart">Art des Datenbank um eine Unterscheidung zu treffen</param>
	'' <returns></returns>
	Public Function getDBValue(o As Object, spalte As Spalte, DBart As DatenbankArt) As Object
		If TypeOf o Is [Enum] Then
			Return Convert.ToInt32(o)
		ElseIf o Is Nothing Then
			Return Nothing
		ElseIf IsDBNull(o) Then
			Return Nothing
		End If
		If spalte.ObjectParameter Is Nothing Then
			If TypeOf o Is Datenmodel.Stammdaten.StammdatenMaster.StammdatenElement OrElse TypeOf o Is Datenmodel.Stammdaten.StammdatenMasterString.StammdatenElementString Then
				Return o.Id
			ElseIf TypeOf o Is Integer AndAlso spalte.type Is Datenbank.DatenArt.DATETIME Then
				Return Nothing
			ElseIf spalte.type Is Datenbank.DatenArt.DATETIME Then
				Return o.Year.ToString.PadLeft(4, "0") & "-" & o.Month.ToString.PadLeft(2, "0") & "-" & o.Day.ToString.PadLeft(2, "0") & " " &
						   o.Hour.ToString.PadLeft(2, "0") & ":" & o.Minute.ToString.PadLeft(2, "0") & ":" & o.Second.ToString.PadLeft(2, "0")
			ElseIf (DBart = DatenbankArt.Access OrElse DBart = DatenbankArt.AccessAlt) AndAlso spalte.type Is Datenbank.DatenArt.DOUBLE_ Then
				Return o.ToString.Replace(",", ".")
			ElseIf TypeOf o Is String Then
				If o.Contains("'") Then o = o.Replace("'", "´")
				If o.Length > spalte.type.length AndAlso Not spalte.type Is Datenbank.DatenArt.LONGTEXT Then o = o.Substring(0, spalte.type.length)
				If o.Contains("\") Then o = o.Replace("\", "\\")
				Return o
			ElseIf TypeOf o Is Guid Then
				Return o.ToString
			Else
				Return o
			End If
		Else
			Return o.GetType.GetProperty(spalte.ObjectParameter).GetValue(o)
		End If
	End Function
	''' <summary>
	''' Gibt einen mittels der DB formatierte Zeichenkette
	''' </summary>
	''' <param name="o">Wert</param>
	''' <param name="spalte">Spaltendefinition</param>
	''' <param name="DBart">Wenn damit Unterschiede in der DB behandelt werden müssen</param>
	''' <returns></returns>
	Public Function getDBString(o As Object, spalte As Spalte, DBart As DatenbankArt) As String
		Dim ret As Object = getDBValue(o, spalte, DBart)
		If ret Is Nothing Then
			Return "NULL"
		ElseIf spalte.type Is DatenArt.BOOL Then
			Return ret
		Else
			Return "'" & ret.ToString & "'"
		End If
	End Function
	''' <summary>
	''' Liest einen Wert aus einer Datenzeile und wandelt ihn nach der Spaltenart.
	''' Spalten eines Joins heißen "Tabelle.Spalte"; fehlende Spalten und DBNull geben Nothing
	''' </summary>
	Public Function getDBItem(row As DataRow, name As String, Tabelle As Tabelle, Optional spaltenArt As DatenArt = Nothing) As Object
		If row Is Nothing OrElse String.IsNullOrEmpty(name) Then Return Nothing
		If Not row.Table.Columns.Contains(name) Then name = Tabelle?.Name & "." & name
		If Not row.Table.Columns.Contains(name) Then Return Nothing
		Dim o = row(name)
		If o Is Nothing OrElse IsDBNull(o) OrElse spaltenArt Is Nothing Then Return If(IsDBNull(o), Nothing, o)
		If spaltenArt Is DatenArt.UUID Then
			If TypeOf o Is Guid Then Return o
			Dim g As Guid
			' Im alten Access sind die Schlüssel Zahlen, die der Aufrufer mit GetUUIDfromValue wandelt
			If Guid.TryParse(o.ToString, g) Then Return g
			Return o
		ElseIf spaltenArt Is DatenArt.INT Then
			Return CInt(o)
		ElseIf spaltenArt Is DatenArt.DOUBLE_ Then
			Return If(IsNumeric(o), CDbl(o), o)
		ElseIf spaltenArt Is DatenArt.BOOL Then
			Return CBool(o)
		ElseIf spaltenArt Is DatenArt.DATETIME Then
			Return CDate(o)
		ElseIf spaltenArt Is DatenArt.LONGTEXT OrElse spaltenArt.ToString.StartsWith("VARCHAR") Then
			Return CStr(o)
		ElseIf spaltenArt Is DatenArt.KOMPAKTUUID Then
			If TypeOf o Is Guid Then Return o
			If TypeOf o Is Byte() Then Return New Guid(BitConverter.ToString(o).Replace("-", ""))
			Return KeyFunktionen.GetUUIDFromShortUUID(o)
		End If
		Return o
	End Function
	''' <summary>
	''' Gibt den Pfad für Terminal Anwendungen nach Mandant und Betrieb an
	''' </summary>
	''' <param name="IstMandant"></param>
	''' <param name="betrieb"></param>
	''' <returns></returns>
	Public Function DungePfad(IstMandant As Boolean, betrieb As Integer) As String
		If IstMandant Then
			Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "DorreTec", betrieb, "Düngebedarf")
		Else
			Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "DorreTec", "Düngebedarf")
		End If
	End Function

End Module
End Namespace
