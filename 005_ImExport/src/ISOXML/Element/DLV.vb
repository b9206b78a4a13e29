' Data record pairing a DDIid string and its DPD with an integer value, a DETid and its DET, a
' parameter group and a start and stop bit.
Namespace ISOXML.Element
    Public Class DLV
        Public Property DDIid As String
        Public Property DDI As DPD
        Public Property Value As Integer
        Public Property DETid As String
        Public Property DET As DET
        Public Property ParameterGroup As Integer
        Public Property StartBit As Integer
        Public Property StopBit As Integer
        Public Property Verwenden As Boolean = True

    End Class
End Namespace
