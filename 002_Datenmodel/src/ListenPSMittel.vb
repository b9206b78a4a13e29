''' <summary>
''' Holds a product's name, group, PSNummer and DatenStand date.
''' </summary>
Public Class ListenPSMittel
    Inherits SharedTypeMaster
    Public Property Mittel As String
    Public Property Gruppe As String
    Public Property PSNummer As String
    Public Property DatenStand As Date
End Class
