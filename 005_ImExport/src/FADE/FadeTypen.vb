Namespace FADE
    ''' <summary>What a zip received from the exchange portal holds.</summary>
    Public Enum ZipType
        Shape
        Taskdata
        Unknown
    End Enum

    ''' <summary>A received file being read: where it was unpacked, what it holds and the file itself.</summary>
    Public Class DetailInfo
        Public Property Pfad As String
        Public Property Typ As ZipType
        Public Property FilePath As String
    End Class

    ''' <summary>Where a received file stands.</summary>
    <Serializable>
    Public Enum DateiStatus
        Neu
        Verarbeitet
        Fehler
    End Enum

    ''' <summary>A capability code of an endpoint with its readable name.</summary>
    Public Class KlarFähigkeit
        Public Property Code As String
        Public Property Name As String
    End Class
End Namespace
