' Builds a string-keyed lookup of planting forms, each with an integer Bereich that splits the
' forms into two sets.
Namespace Stammdaten
Public Class ObstBaumformen
	Inherits StammdatenMasterString
	Public Class Baumform
		Inherits StammdatenMasterString.StammdatenElementString
		Public Property Bereich As Integer
		Public Sub New(ByVal Id As String, ByVal Name As String, ByVal Bereich As Integer)
			Me.Id = Id
			Me.Name = Name
			Me.Bereich = Bereich
		End Sub
	End Class
	Public Sub New()
		' The three-letter codes are tree forms with Bereich 0; KEI has only a dash as its name.
		Add("KEI", "-", 0)
		Add("BIB", "Bibaum", 0)
		Add("HOH", "Hohlkrone", 0)
		Add("PAL", "Palmette", 0)
		Add("PYR", "Pyramide", 0)
		Add("RUN", "Rundkrone", 0)
		Add("SPI", "Spindel", 0)
		Add("SUP", "Superspindel", 0)
		' The erd entries form the second set, all with Bereich 67.
		Add("erdEben", "ebenerdig", 67)
		Add("erdEDamm", "Einzeldamm", 67)
		Add("erdDDamm", "Doppeldamm", 67)
		Add("erdBeet", "Beetkultur", 67)
	End Sub
	''' <summary>
	''' Adds through the Dictionary, so a repeated id raises an ArgumentException.
	''' </summary>
	Friend Overloads Sub Add(ByVal id As String, ByVal name As String, ByVal Bereich As Integer)
		MapObject.Add(id, New Baumform(id, name, Bereich))
	End Sub
End Class
End Namespace
