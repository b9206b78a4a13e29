' BinData gathers a TLGname, DLV values, GPS info, byte-keyed dictionaries and BinValue rows; each
' BinValue row holds a tag, milliseconds, a position and nullable integer values.
Namespace ISOXML.Klassen
Public Class BinData
    Public Property TLGname As String
    Public Property DLVvalues As New List(Of Element.DLV)
    Public Property GPSinfo As GPSinfo
    Public Property UseValue As New Dictionary(Of Byte, Boolean)
    Public Property UmsetzListe As New Dictionary(Of Byte, Byte)
    Public Property ArrayWidth As Byte
    Public Property GPSOffset As Integer
    Public Property BinVals As New List(Of BinValue)
End Class
Public Class BinValue
    Public Property Tag As Int16
    Public Property MSec As Int32
    Public Property Lat As Double
    Public Property Lng As Double
    Private _Werte() As Int32?
    ''' <summary>
    ''' Must run before the indexer is used, because _Werte starts as Nothing; value 5 gives indexes
    ''' 0 to 5, six slots.
    ''' </summary>
    Public Sub SetArrayLength(value As Integer)
        ReDim _Werte(value)
    End Sub
    Default Public Property Werte(index As Integer) As Int32?
        Get
            Return _Werte(index)
        End Get
        Set(value As Int32?)
            _Werte(index) = value
        End Set
    End Property
End Class
End Namespace
