Namespace Stammdaten
	''' <summary>
	''' Three-digit zone ids with gaps; there is no id 0 entry.
	''' </summary>
	Public Class Bodenklimaraum
		Inherits StammdatenMaster

		''' <summary>
		''' The constructor calls the inherited Add ten times with literal id and description pairs,
		''' in ascending id order from 109 to 152.
		''' </summary>
		Public Sub New()

			Add(109, "diluviale Böden der Altmark und nördl. Niedersachsen / sandige Böden")
			Add(111, "Verwitterungsböden in Übergangslagen (Ost)")
			Add(134, "Höhenlagen West")
			' This text and the one for 148 end with a space, which any exact text comparison has
			' to match.
			Add(145, "Südhannover / Lehmböden ")
			Add(146, "Lüneburger Heide / sandige Böden")
			Add(147, "mittleres Nds. / leichte Lehmböden")
			Add(148, "Südwestliches W-E-Gebiet / sandige Böden ")
			Add(150, "Nordwestliches W-E-Gebiet / sandige Böden")
			Add(151, "Elbe-Weser-Dreieck / sandige Böden")
			Add(152, "Nds.Küsten- und Elbmarsch / schwere Lehm- und Tonböden")

		End Sub
	End Class
End Namespace
