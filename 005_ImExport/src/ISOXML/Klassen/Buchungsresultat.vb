' Holds a task name and key, optional start and end dates, per-device values and a ZeitSumme list;
' Devices starts as an empty list, while ZeitWerte stays Nothing until assigned.
Namespace ISOXML.Klassen

Public Class Buchungsresultat
    Public Property TSKname As String
    Public Property TSKkey As String

    Public Property StartDatum As Date?
    Public Property Enddatum As Date?

    Public Property Devices As New List(Of DeviceValues)
    Public Property ZeitWerte As List(Of ZeitSumme)

    Public Class DeviceValues
        Public Property Job As String
        Public Property DeviceKey As String
        Public Property DevcieKlarName As String
        Public Property Fläche As Integer?
        ''' <summary>
        ''' Divides Fläche by 10000, e.g. 25000 gives 2.5; it returns Nothing when Fläche is empty,
        ''' and assigning to it changes nothing.
        ''' </summary>
        Public Property FlächeHa As Double?
            Get
                If Fläche.HasValue Then
                    Dim wert As Double? = Fläche
                    Return wert / 10000
                End If
            End Get
            Set(value As Double?)

            End Set
        End Property
        Public Property Liter As Integer?
        Public Property Kilogramm As Integer?
        Public Property Diesel As Double?
        Public Property Feuchte As Double?
        Public Property Ertrag As Integer?
        ''' <summary>
        ''' Divides Ertrag by 1000, e.g. 4500 gives 4.5; it returns Nothing when Ertrag is empty,
        ''' and setting it is ignored.
        ''' </summary>
        Public Property ErtragTon As Double?
            Get
                If Ertrag.HasValue Then
                    Dim wert As Double? = Ertrag
                    Return wert / 1000
                End If
            End Get
            Set(value As Double?)

            End Set
        End Property
    End Class

End Class
End Namespace
