' Plain data holders: one pairs a resource with a quantity and booking area, the other holds
' Ngesamt and Nwirksam.
Imports Datenmodel.Betriebsmittel

Namespace Buchen
Public Class DetailVisualisierung
    Public Property Mittel As BetriebsmittelElementMaster
    Public Property Menge As Double

    Public Property Bereich As BuchungsBereich

End Class
Public Class DungDetailsInfo
    Public Property Ngesamt As Double
    Public Property Nwirksam As Double

End Class
End Namespace
