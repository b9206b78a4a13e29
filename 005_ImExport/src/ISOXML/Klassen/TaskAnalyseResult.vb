' Collects the devices, binary data and task data gathered by one analysis.
Imports ImExport.ISOXML.Element

Namespace ISOXML.Klassen
Public Class TaskAnalyseResult
        Public Property DVCs As New List(Of DVC)
        Public Property BinDatas As New List(Of BinData)
    Public Property TaskData As New List(Of TSKdata)
End Class
End Namespace
