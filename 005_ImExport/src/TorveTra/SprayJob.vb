' Plain data holder for a job with nullable identifiers, a name, and a list of nested JobItem
' entries.
Namespace TorveTra
    Public Class SprayJob
        Public Property ID As Guid?
        Public Property Name As String
        ''' <summary>
        ''' Starts as an empty list, so a new SprayJob has no Nothing target list unless reassigned.
        ''' </summary>
        Public Property TargetList As New List(Of JobItem)
        Public Property DeviceID As Guid?

        Public Class JobItem
            Public Property ID As Integer?
            Public Property Sorte As Guid?
            Public Property Schlag As Guid?
            Public Property Programm As Guid?
        End Class
    End Class
End Namespace
