' Holds plant protection data: waiting-period dates, a copper amount, treatments keyed by PsMittel
' with count, maximum and conditions, and dated conditions per agent. The Hat flags, except
' HatAuflagen, are computed from these values on each read.
Imports Datenmodel.Betriebsmittel

Namespace GrundDaten
Public Class PSInformationen
    Public Sub New()
        WartezeitAktiv = Nothing
    End Sub
    Public Property WartezeitAktiv As Boolean?
    Public Property WartezeitF As Date?
    Public Property Wartezeit As Date?
    Public ReadOnly Property HatWZ As Boolean

        Get
            ' True as soon as either date is set, whatever WartezeitAktiv holds.
            Return Wartezeit IsNot Nothing OrElse WartezeitF IsNot Nothing
        End Get
    End Property

    Public Property KupferMenge As Double?
    Public ReadOnly Property HatKupfer As Boolean
        Get
            ' A zero or negative amount counts as no copper, so 0 gives False.
            Return KupferMenge IsNot Nothing AndAlso KupferMenge > 0
        End Get

    End Property

    Public Property Behandlungen As New ObservableDictionary(Of PsMittel, BehandlungsWert)
    Public ReadOnly Property HatBehandlungen() As Boolean
        Get
            Return Behandlungen.Count > 0
        End Get
    End Property
    Public Property Auflagen As New List(Of PSAuflagen)
    ''' <summary>
    ''' Unlike the other Hat flags this one is stored rather than derived, so nothing here keeps it
    ''' in step with Auflagen.
    ''' </summary>
    Public Property HatAuflagen As Boolean

    Public Class BehandlungsWert
        Public Property Mittel As PsMittel
        Public Property Behandlungen As Double
        Public Property MaximalZahl As Integer?
        Public Property Datum As Date
        Public Property Auflagen As New List(Of Stammdaten.PSAuflagen.PSAuflage)
    End Class
    Public Class PSAuflagen
        Public Property Mittel As Betriebsmittel.PsMittel
        Public Property Datum As Date

        Public Property Auflage As Stammdaten.PSAuflagen.PSAuflage
    End Class
End Class
End Namespace
