' Holds what is read from one TLG log file: the DLV definitions keyed by an integer, the GPS
' header layout, and the decoded records. Each record maps DLVs to raw values, which are shown
' using a DVP's scale and unit. CalculateHeaderLength turns the GPSconfig flags into the byte
' length stored in GPSoffset.
Namespace ISOXML.Lesen
Public Class TLGinfo
    Public Property File As String
    Public Property DLVs As New Dictionary(Of Integer, ISOXML.Element.DLV)
    Friend DLVcount As Integer
    Friend GPSoffset As Integer
    Friend GPSInfo As New GPSconfig
    Public Property BinValues As New List(Of BinValue)
    ''' <summary>
    ''' Adds a fixed byte width for each set flag from C to I, while A and B add nothing. With C, D
    ''' and H set, the result is 4 + 1 + 4 = 9. GPSoffset keeps the value from the last call, so it
    ''' must be recomputed after GPSInfo changes.
    ''' </summary>
    Friend Sub CalculateHeaderLength()
        Dim Laenge As Integer = 0
        If GPSInfo.C Then Laenge += 4
        If GPSInfo.D Then Laenge += 1
        If GPSInfo.E Then Laenge += 2
        If GPSInfo.F Then Laenge += 2
        If GPSInfo.G Then Laenge += 1
        If GPSInfo.H Then Laenge += 4
        If GPSInfo.I Then Laenge += 2
        GPSoffset = Laenge
    End Sub

    Friend Class GPSconfig
        Friend A As Boolean
        Friend B As Boolean
        Friend C As Boolean
        Friend D As Boolean
        Friend E As Boolean
        Friend F As Boolean
        Friend G As Boolean
        Friend H As Boolean
        Friend I As Boolean
    End Class

    Public Class BinValue
        ''' <summary>
        ''' Holds the default Date value until a reading assigns one.
        ''' </summary>
        Public Property Datum As Date = New Date()
        Public Property Position As Datenmodel.Punkt
        Public Property Status As Boolean
        Public Property Values As New Dictionary(Of ISOXML.Element.DLV, BinWert)
        Public Property Geprüft As Boolean
        Public Property Schlag As Datenmodel.GrundDaten.Schlaege.Schlag
        Public Property TLGDatei As String
        Public Property Count As Integer
    End Class

    Public Class BinWert
        Dim RawValue As Integer
        Dim _dvp As Element.DVP
        Public Sub New(value As Integer, dvp As Element.DVP)
            RawValue = value
            _dvp = dvp
        End Sub
        ''' <summary>
        ''' With a DVP, the raw integer is multiplied by Scale and followed by a space and the unit
        ''' name, so raw 250 with scale 2 gives "500 " plus the unit. Without a DVP, the raw number
        ''' is returned as text.
        ''' </summary>
        Public ReadOnly Property Wert As String
            Get
                If _dvp IsNot Nothing Then
                    Return (RawValue * _dvp.Scale).ToString & " " & _dvp.UnitName
                Else
                    Return RawValue
                End If
            End Get
        End Property
    End Class
    Public Class TeilSpur
        Public Property Fahrspur As New List(Of Datenmodel.Punkt)
        Public Property Status As SpurStatus
        Public Property Zeitpunkt As Date
        Friend Counter As Integer
        ''' <summary>
        ''' MemberwiseClone is shallow: the clone shares the same Fahrspur list, so points added
        ''' through one are seen by the other.
        ''' </summary>
        Public Function Clone() As Object
            Return MemberwiseClone()
        End Function
    End Class


    Public Class StatusWechselPunkt
        Public Property Punkt As Datenmodel.Punkt
        Public Property Zeitpunkt As Date
        ''' <summary>
        ''' Stays Nothing until set separately; the constructor fills only the position and the
        ''' start time.
        ''' </summary>
        Public Property AusZeitpunkt As Date?

        Public Sub New(Pos As Datenmodel.Punkt, Zeit As Date)
            Punkt = Pos
            Zeitpunkt = Zeit
        End Sub
    End Class
End Class
End Namespace
