' Describes a field as plain data: identifiers, name, area, customer and farm, plus its boundary
' held twice, as typed points in Punkte and as bare positions in Geometrie.
Namespace ISOXML.Klassen
Public Class Feld
            Public Property FeldID As String
            Public Property FMSID As String
            Public Property Bezeichnung As String
            Public Property Fläche As Integer
        Public Property Kunde As String
        Public Property Betrieb As String
        'Umgrenzung
        Public Property Punkte As New List(Of Punkt)
            Public Property Geometrie As New List(Of POSdata)

            Public Class Punkt
                Public Property Typ As Integer
            Public Property GeoPos As POSdata
            End Class
        End Class
End Namespace
