Namespace ISOXML.Lesen
    ''' <summary>State of a track piece read from a binary log: Aus = 0 (no work), working, working
    ''' on an assigned field, working outside any field.</summary>
    Public Enum SpurStatus
        Aus = 0
        Ein
        Aktiv
        AktivNichtzugeordnet
    End Enum

    ''' <summary>Where task data being booked came from: read here directly, received through the
    ''' exchange portal, or read from a task-data folder.</summary>
    Public Enum BuchungsModi
        Direkt
        Agrirouter
        TaskdataEinlesen
    End Enum
End Namespace

Namespace ISOXML.Element
    ''' <summary>An element holding allocation stamps (ASP).</summary>
    Public Interface IASPcontainer
        Property ASPs As List(Of ASP)
    End Interface
End Namespace
