' Exposes the data model from Daten.Instance plus four untyped properties.
Imports Datenmodel

Public Class ImExport
	Property DModell As Daten = Daten.Instance
	Property BWOnline
	Property FarmBlick
	Property ISOxml
	Property SmartSpray
End Class
