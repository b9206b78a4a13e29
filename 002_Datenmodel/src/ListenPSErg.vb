''' <summary>
''' Holds one product entry with its Datenstand, identifiers, active substance, copper content,
''' hazard class and optional ZulaEnde, plus its ListenPSIndikation entries; the Indikationen list
''' has no initializer, so it stays Nothing until assigned.
''' </summary>
Public Class ListenPSErg
    Inherits SharedTypeMaster
    Public Property Datenstand As DateTime
    Public Property Mittel As String
    Public Property PSNummer As String
    Public Property Gruppe As String
    Public Property DBNummer As String
    Public Property WirkGruppe As Integer
    Public Property Dosiereinheit As Integer
    Public Property Wirkstoff As String
    Public Property ZulaEnde As Date?
    Public Property Auflagen As String
    Public Property Beize As Boolean
    Public Property CuGehalt As Double
    Public Property GefahrenKlasse As Integer
    Public Property Indikationen As List(Of ListenPSIndikation)

End Class
