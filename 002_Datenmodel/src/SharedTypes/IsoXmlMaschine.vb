' Describes a machine by Name and Hersteller text, with Kategorie and AbrechnungModus taken from
' StammdatenElement entries.
Imports Datenmodel.Stammdaten

Namespace SharedTypes
Public Class IsoXmlMaschine
    Public Property Name As String
    Public Property Kategorie As Stammdaten.StammdatenMaster.StammdatenElement
    Public Property AbrechnungModus As Stammdaten.StammdatenMaster.StammdatenElement
    Public Property Hersteller As String
End Class
End Namespace
