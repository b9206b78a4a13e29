' Holds crop categories under integer ids, each with a one-letter group Key, and adds a lookup by
' that Key.
Namespace Stammdaten
Public Class KulturKategorien
	Inherits StammdatenMaster
	Public Class KulturKategorie
		Inherits StammdatenMaster.StammdatenElement
		Public Property Key As String
		Public Sub New(id As Integer, Name As String, Gruppe As String)
			Me.Id = id
			Me.Name = Name
			Me.Key = Gruppe
		End Sub
	End Class
	''' <summary>
	''' Scans all values one by one and returns the first element whose Key equals the argument, or
	''' Nothing if none does. The shown keys are all distinct, so at most one entry matches.
	''' </summary>
	Public Overloads Function GetElement(key As String) As KulturKategorie
		For Each k As KulturKategorie In MapObject.Values
			If k.Key = key Then Return k
		Next
		Return Nothing
	End Function
	Public Sub New()
		Add(0, "", "")
		Add(1, "Ackerbau", "A")
		Add(2, "Futterbau", "F")
		Add(3, "Obstbau", "O")
		Add(4, "Gemüsebau", "G")
		Add(5, "Sonstige Kulturen", "S")
		Add(6, "Zwischenfrüchte", "Z")
		Add(7, "Kräuter", "H")
		Add(8, "Nicht erntbar (X)", "X")
	End Sub
	Public Overloads Sub Add(ByVal id As Integer, ByVal name As String, ByVal gruppe As String)
		MapObject.Add(id, New KulturKategorie(id, name, gruppe))
	End Sub
End Class
End Namespace
