''' <summary>
''' Holds one indication row for a product with its crops, waiting time, period and conditions.
''' Regelaufwand, MaxIndi, MaxKult and ZulaEnde are nullable, so Nothing can mark a missing value
''' apart from zero, while RegelaufwandTEXT keeps the rate as text.
''' </summary>
Public Class ListenPSIndikation
    Inherits SharedTypeMaster
    Public Property Datenstand As DateTime
    Public Property Kulturen As String
    Public Property Wartezeit As String
    Public Property Indikation As String
    Public Property Zeitraum As String
    Public Property RegelaufwandTEXT As String
    Public Property Regelaufwand As Double?
    Public Property Unterglas As Boolean
    Public Property Auflagen As String
    Public Property MaxIndi As Integer?
    Public Property MaxKult As Integer?
    Public Property Beizmittel As Boolean
    Public Property Höhenbezug As Boolean
    Public Property ZulaEnde As Date?
    Public Property Zulassungsart As Integer
    Public Property ZulaNr As String


End Class
