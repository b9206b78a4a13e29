' Describes one table column: its Name and AccessName, its DatenArt, an optional UUIDArt with the
' member name used for references, and flags. The UUID type can only be built through the
' constructor that takes a UUIDArt.
Imports Datenmodel.Stuff.KeyFunktionen
Public Class Spalte
    Public Name As String
    Public AccessName As String
    Public type As Datenbank.DatenArt
    Public notNull As Boolean = False
    Public UUIDArt As UUIDArt
    Public ObjectParameter As String
    Public AccessHatUUID As Boolean
    Public NurSchreiben As Boolean
    Public StandardWert As String

    ''' <summary>
    ''' Returns Name for MySQL and AccessName otherwise; both constructors set the two to the same
    ''' value.
    ''' </summary>
    Public Function getName(isMysql As Boolean) As String
        If isMysql Then
            Return Name
        Else
            Return AccessName
        End If
    End Function
    Public Sub New(AccessName As String, type As Datenbank.DatenArt)
        Me.AccessName = AccessName
        Name = AccessName
        Me.type = type
        ' DatenArt is compared by reference, so only the shared UUID instance is rejected; the
        ' error is logged and then raised, so no instance is returned.
        If type Is Datenbank.DatenArt.UUID Then
            Print.Fehler("Datenmodel -> Datenbank -> Spalte: Für UUIDs ist eine UUIDArt erforderlich")
            Err.Raise(Number:=-2147220991, Source:="Datenmodel -> Datenbank -> Spalte", Description:="Für UUIDs ist eine UUIDArt erforderlich", HelpFile:="", HelpContext:=123)
        End If
    End Sub
    Public Sub New(AccessName As String, type As Datenbank.DatenArt, UUIDArt As UUIDArt, Optional ObjectParameter As String = Nothing, Optional AccessHatUUID As Boolean = False, Optional NurSchreiben As Boolean = False)
        Me.AccessName = AccessName
        Name = AccessName
        Me.type = type
        Me.UUIDArt = UUIDArt
        Me.ObjectParameter = ObjectParameter
        Me.AccessHatUUID = AccessHatUUID
        Me.NurSchreiben = NurSchreiben
    End Sub
End Class
