Public Class ucDungPlanung
End Class
