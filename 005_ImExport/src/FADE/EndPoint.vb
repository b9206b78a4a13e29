' Holds one endpoint's identifiers, application type and send and receive capabilities, as strings
' and as KlarFähigkeit lists, plus WPF collection views.
Namespace FADE
Public Class Endpoint
    Public Property endpointID As String
    Public Property endpointName As String
    Public Property endpointCustomName As String
    Public Property applicationType As String
    ''' <summary>
    ''' These string lists and both views stay Nothing until assigned; the KlarFähigkeit lists start
    ''' empty.
    ''' </summary>
    Public Property sendCapabilities As List(Of String)
    Public Property receiveCapabilities As List(Of String)
    Public Property SendeFähigkeiten As New List(Of KlarFähigkeit)
    Public Property EmpfangFähigkeiten As New List(Of KlarFähigkeit)
    Public Property SendeView As System.Windows.Data.ListCollectionView
    Public Property EmpfangView As System.Windows.Data.ListCollectionView
End Class
End Namespace
