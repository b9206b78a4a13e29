' Abstract DatenElemetMaster subtype holding geodata, a QS number, a name and the flags Unterglas
' and PoseidonAuschluss; concrete subclasses supply RefreshDungInfo, AngebauteKultur and
' IstHofstelle.
Imports Datenmodel.GeoDaten
Imports Datenmodel.Kulturen
Imports Datenmodel.Stammdaten
Namespace GrundDaten
Public MustInherit Class SchlagSatzMaster
    Inherits DatenElemetMaster
    Protected Sub New()
    End Sub
    Public Property GeoDaten As GeoDaten.GeoData
    Public Property QSNummer As Integer
    Public Property Name As String
    Public Property Unterglas As Boolean
    Public Property PoseidonAuschluss As Boolean
    Public MustOverride Sub RefreshDungInfo()
    Public MustOverride Function AngebauteKultur() As Kulturen.Kultur
    Public MustOverride Function IstHofstelle() As Boolean

End Class


End Namespace
