' Records a start time, an optional stop time, a status value, and lists of DLV entries and
' points; Duration is worked out when no numeric value was set.
Namespace ISOXML.Element
Public Class TIM
    Public Property StartAt As Date
    Public Property StopAt As Date?
    Private _Duration As String
    ''' <summary>
    ''' Returns the stored text if it is numeric; otherwise the seconds from StartAt to StopAt, e.g.
    ''' 10:00:00 to 10:01:30 gives 90; otherwise 0.
    ''' </summary>
    Public Property Duration As String
        Get
            If IsNumeric(_Duration) Then
                Return _Duration
            ElseIf StopAt.HasValue Then
                Return DateDiff(DateInterval.Second, StartAt, StopAt.Value)
            Else
                Return 0
            End If
        End Get
        Set(value As String)
            _Duration = value
        End Set
    End Property
    Public Property StatusValue As Integer
    Public Property DLVs As New List(Of DLV)
    Public Property Points As New List(Of System.Windows.Point)
End Class
End Namespace
