Public Class ucPSPlanung
End Class
