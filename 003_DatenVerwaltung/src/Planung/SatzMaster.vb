' Base for Satz view models: each subclass rates its entries in Bewerten and reports their number
' through GesamtZahl.
Namespace Planung

    Public MustInherit Class SatzMaster
        Public Property Satz As Datenmodel.GrundDaten.Saetze.Satz
        Public Property IstDefault As Boolean

        Public MustOverride Sub Bewerten()

        Public MustOverride ReadOnly Property GesamtZahl As Integer

    End Class
End Namespace
