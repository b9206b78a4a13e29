''' <summary>
''' The markup holds only an empty DockPanel named panDetail, and this class adds no logic.
''' </summary>
Public Class ucMitarbeiterverwaltung
End Class
