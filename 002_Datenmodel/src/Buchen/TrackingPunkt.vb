' Holds one tracking point as integer longitude, latitude and time, plus a sequence Guid, read
' from a DataRow and written back as generated INSERT queries. Both shared InsertQuery overloads
' end in the one that takes a short id string. That overload writes the id as a quoted string
' literal for Access databases and as a 0x hex literal for all others.
Namespace Buchen

    Public Class TrackingPunkt


        Public Property Lng As Integer
        Public Property Lat As Integer
        Public Property Zeitpunkt As Integer
        Public Property Sequenz As Guid

        ''' <summary>
        ''' Dividing by 3600000 gives a Double, so a stored Lng of 36000000 yields 10.0.
        ''' </summary>
        Public Function Xpos() As Double
            Return Lng / 3600000
        End Function
        Public Function YPos() As Double
            Return Lat / 3600000
        End Function

        Public Sub New()

        End Sub
        Public Sub New(row As DataRow, Optional Sequenz As Guid? = Nothing)
            ' An explicit Sequenz argument wins; otherwise the column is read as a compact UUID
            ' and converted.
            Me.Sequenz = If(Sequenz, getDBItem(row, "Sequenz", Datenbank.DatenArt.KOMPAKTUUID))
            Lng = getDBItem(row, "Lng", Nothing)
            Lat = getDBItem(row, "Lat", Nothing)
            Zeitpunkt = getDBItem(row, "Zeitpunkt", Nothing)
        End Sub
        ''' <summary>
        ''' Returns Nothing for DBNull or null cells, so an empty Lng, Lat or Zeitpunkt becomes 0
        ''' when assigned to the Integer property.
        ''' </summary>
        Private Function getDBItem(row As DataRow, name As String, Optional spaltenArt As Datenbank.DatenArt = Nothing)
            Dim obj = row(name)
            If TypeOf obj Is System.DBNull OrElse obj Is Nothing Then
                Return Nothing
            ElseIf spaltenArt Is Datenbank.DatenArt.KOMPAKTUUID Then
                Return Stuff.KeyFunktionen.GetUUIDFromShortUUID(obj)


            Else
                Return obj

            End If
        End Function

        Public Shared Function InsertQuery(ShortId As String, Lng As Integer, Lat As Integer, Zeitpunkt As Integer, Tabelle As Datenbank.Tabelle) As Datenbank.Query

            Dim istAccess = Tabelle.DatenbankArt = Datenbank.DatenbankArt.Access OrElse Tabelle.DatenbankArt = Datenbank.DatenbankArt.AccessAlt
            ' Access ids are quoted and escaped, so they skip this check. Other databases insert
            ' the id raw after 0x, so it must contain only hex digits.
            If Not istAccess AndAlso Not IstHexZeichenfolge(ShortId) Then
                Throw New ArgumentException("Die Sequenz-ID muss hexadezimal sein.", NameOf(ShortId))
            End If

            ' For example, a'b becomes 'a''b' for Access, while 1F becomes 0x1F elsewhere.
            Dim consId = If(istAccess, "'" + If(ShortId, "").Replace("'", "''") + "'", "0x" + ShortId)

            Return New Datenbank.Query($"INSERT INTO {Datenbank.Query.getTabellenname(Tabelle.DatenbankArt, Tabelle.Name)} (Sequenz, Lng, Lat, Zeitpunkt) VALUES (" & consId & ", '" & Lng & "', '" & Lat & "', '" & Zeitpunkt & "')", Tabelle.DatenbankArt, Nothing, False)

        End Function
        Public Shared Function InsertQuery(row As DataRow, Tabelle As Datenbank.Tabelle) As Datenbank.Query

            Dim obj = row("Sequenz")
            Dim sequenzId = ""
            If TypeOf obj Is String Then
                sequenzId = obj
            Else
                ' Byte values are decoded as short UUID text and expanded to a Guid. Removing the
                ' dashes leaves a pure hex string for the 0x literal.
                sequenzId = System.Text.Encoding.Default.GetString(CType(row("Sequenz"), Byte()))
                sequenzId = Stuff.KeyFunktionen.GetUUIDFromShortUUID(sequenzId).ToString.Replace("-", "")
            End If

            Return InsertQuery(sequenzId, CInt(row("Lng")), CInt(row("Lat")), CInt(row("Zeitpunkt")), Tabelle)
        End Function
        Public Function InsertQuery(ShortId As String, Tabelle As Datenbank.Tabelle) As Datenbank.Query
            Return InsertQuery(ShortId, Lng, Lat, Zeitpunkt, Tabelle)
        End Function

        Private Shared Function IstHexZeichenfolge(wert As String) As Boolean
            ' A null id passes, so non-Access databases get just 0x.
            If wert Is Nothing Then Return True
            For Each c As Char In wert
                If Not Uri.IsHexDigit(c) Then Return False
            Next
            Return True
        End Function

        Public Shared Function createTabelle(Datenmodel As Daten) As Datenbank.Tabelle
            ' Column names match the ones the DataRow constructor reads.
            Return New Datenbank.Tabelle(Nothing, "TrackingPunkt", "", New Dictionary(Of String, Spalte) From {
                    {"Sequenz", New Spalte("", Datenbank.DatenArt.KOMPAKTUUID)},
                 {"Lng", New Spalte("", Datenbank.DatenArt.INT)},
                 {"Lat", New Spalte("", Datenbank.DatenArt.INT)},
                 {"Zeitpunkt", New Spalte("", Datenbank.DatenArt.INT)}
                }, True, Datenmodel)
        End Function
    End Class
End Namespace
