' Maps a soil-sample letter to a background colour name and a text colour name as string-keyed
' elements; the empty key gives white on white.
Namespace Stammdaten
	Public Class BodenProbeFarben
		Inherits StammdatenMasterString

		Public Sub New()
			Add("", "White", "White")
			Add("A", "DarkBlue", "White")
			Add("B", "SteelBlue", "White")
			Add("C", "LimeGreen", "Black")
			Add("D", "Yellow", "Black")
			Add("E", "Red", "Black")
			Add("F", "Fuchsia", "Black")
		End Sub

		''' <summary>
		''' Id and Name both hold the letter; the colours are stored as plain names such as
		''' "DarkBlue" and are not parsed here.
		''' </summary>
		Friend Sub Add(ByVal id As String, ByVal hintergrund As String, ByVal textfarbe As String)
			MapObject.Add(id, New BodenProbeFrabe() With {.Id = id, .Name = id, .TextFarbe = textfarbe, .Hintergrund = hintergrund})
		End Sub

		''' <summary>
		''' Display colours for one sample letter, filled in by Add through property initialisers.
		''' </summary>
		Public Class BodenProbeFrabe
			Inherits StammdatenElementString

			Public Sub New()
			End Sub

			Public Property TextFarbe As String
			Public Property Hintergrund As String

		End Class

	End Class
End Namespace
