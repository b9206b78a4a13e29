' A mineral-fertiliser booking detail that records its owner and fixes its booking area.
Namespace Buchen

    Public Class MdDetail
        Inherits BuchungsDetailElementMaster

        Sub New(P As DatenMaster)
            Me.parent = P
            Bereich = BuchungsBereich.Mineraldüngung
        End Sub

    End Class
End Namespace
