''' <summary>
''' Plain data holder pairing a map coordinate and Punkt with Von, Bis, Dauer and an Id.
''' </summary>
Public Class PositionZeitSpanne
	Public Property MapPoint As GMap.NET.PointLatLng
	Public Point As Datenmodel.Punkt
	Public Property Von As DateTime
	Public Property Bis As DateTime
	Public Property Dauer As String
	Public Property Id As Object
End Class
