''' <summary>
''' The markup holds the mode choice (MitarbeiterVW.VerwaltungsModus) and the DockPanel panDetail
''' that the mode fills; this class adds no logic.
''' </summary>
Public Class ucMitarbeiterverwaltung
End Class
