''' <summary>
''' A serialisable pair of integer settings for business and data location.
''' </summary>
<Serializable> Public Class SupportConfigNeu
    Public Property Betrieb As Integer
    Public Property DatenStandort As Integer

End Class
