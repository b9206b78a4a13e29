' Lists hazard classes under integer ids, each with a short code, a description and an OldValue.
' The first ten entries hold letter codes with descriptions and OldValue 0. The nine GHS entries
' have empty descriptions and use OldValue to point back to one of the first ten ids.
Namespace Stammdaten
Public Class GefahrenKlassen
	Inherits StammdatenMaster

	Public Sub New()
		' Every id is a distinct power of two, so several classes fit in one Integer without
		' clashing: 32 Or 16 gives 48.
		Add(1, "E", "Explosionsgefährlich", 0)
		Add(2, "O", "Brandfördernd", 0)
		Add(4, "F", "Leichtentzündlich", 0)
		Add(8, "F+", "Hochentzündlich", 0)
		Add(16, "N", "Umweltgefährlich", 0)
		Add(32, "T", "Giftig", 0)
		Add(64, "T+", "Sehr Giftig", 0)
		Add(128, "Xi", "Reizend", 0)
		Add(256, "Xn", "Gesundheitsschädlich", 0)
		Add(512, "C", "Ätzend", 0)

		Add(1024, "GHS01", "", 1)
		Add(2048, "GHS02", "", 4)
		Add(4096, "GHS03", "", 2)
		' GHS04 keeps OldValue 0, which matches no id here; by contrast, GHS05's 512 points to C.
		Add(8192, "GHS04", "", 0)
		Add(16384, "GHS05", "", 512)
		Add(32768, "GHS06", "", 32)
		Add(65536, "GHS07", "", 128)
		Add(131072, "GHS08", "", 256)
		Add(262144, "GHS09", "", 16)
	End Sub
	Private Sub Add(ByVal id As Integer, ByVal name As String, ByVal beschreibung As String, ByVal oldValue As Integer)
		MapObject.Add(id, New GefahrenKlasse(id, name, beschreibung, oldValue))
	End Sub
	Public Class GefahrenKlasse
		Inherits StammdatenMaster.StammdatenElement
		Public Property Beschreibung As String
		Public Property OldValue As Integer
		Public Sub New(id As Integer, name As String, beschreibung As String, oldVal As Integer)
			Me.Id = id
			Me.Name = name
			Me.Beschreibung = beschreibung
			Me.OldValue = oldVal
		End Sub
	End Class
End Class
End Namespace
