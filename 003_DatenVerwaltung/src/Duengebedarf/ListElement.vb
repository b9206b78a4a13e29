' Simple data holders: each list entry has an Id and a Name, and KulturElement adds a group, an
' integer and two flags.
Namespace Duengebedarf

	Public Class ListElement

		Public Property Id As String
		Public Property Name As String

	End Class

	Public Class KulturElement
		Inherits ListElement

		Public Property Gruppe As String
		Public Property GrundUndKopfDüngung As Boolean
		Public Property ProbeTiefe As Int32
		Public Property NSVkultur As Boolean

	End Class

End Namespace
