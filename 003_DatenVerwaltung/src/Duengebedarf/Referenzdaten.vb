' Data classes for reference records and item entries. Each Referenzdaten holds a key, a portal
' type and a list of name/value pairs, and KeyID reads one named pair from that list. DungItem is
' mutable and raises CodeChanged whenever Code is assigned.
Imports ImExport.JSON
Imports PortalClient.DüngeportalV3
Imports System.IO.Compression
Namespace Duengebedarf

    Public Class Referenzdaten
        Public Property Key As String
        Public Property DatenTyp As PortalClient.DüngeportalV3.ReferenzdatenType
        Public Class Eigenschaft
            Public Property Value As String
            Public Property Name As String
        End Class

        Public ReadOnly Property KeyID As String
            Get
                ' First throws when no pair has that name, or when the list is Nothing, and the
                ' catch turns either case into an empty string.
                Try
                    Return Eigenschaften.First(Function(val) val.Name = "bodenschwere_value").Value
                Catch ex As Exception
                    Return ""
                End Try
            End Get
        End Property

        Public Property Eigenschaften As List(Of Eigenschaft) = New List(Of Eigenschaft)
    End Class

    Public Class DungItem
        Public Sub New()
            EH = "EH/ha"
        End Sub

        Public Function Clone() As DungItem
            ' MemberwiseClone is shallow, so the copy keeps the original's CodeChanged
            ' subscribers.
            Return DirectCast(MemberwiseClone(), DungItem)
        End Function

        Public Delegate Sub CodeChangedEventHandler(Key As String)
        Public Event CodeChanged As CodeChangedEventHandler

        Public Property ID As Int32
        Private _Code As String
        Public Property Code As String
            Get
                Return _Code
            End Get
            Set(value As String)
                _Code = value
                ' Raised on every assignment, even when the value is unchanged.
                RaiseEvent CodeChanged(_Code)
            End Set
        End Property
        Public Property Menge As Double
        Public Property Name As String
        Public Property NGehalt As Double?
        Public Property Gruppe As Char
        Public Property EH As String
    End Class
End Namespace
