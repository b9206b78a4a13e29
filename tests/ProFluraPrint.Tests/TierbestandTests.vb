Imports Datenmodel
Imports Datenmodel.GrundDaten

Public Class TierbestandTests
    Inherits BerichtTest

    <Fact>
    Public Sub ListeDruckenZeigtTiereUndWeide()
        Dim betrieb = NeuerBetrieb("Hofmann")
        ' This is a single stock of 35 dairy cows in 2024 with the first housing form of the
        ' catalog. Only the animal type's name "Milchkühe" is checked in the output.
        Dim liste As New List(Of Tierbestandsdaten.Tierbestand) From {
            New Tierbestandsdaten.Tierbestand(DModell.Grunddaten.Tierbestand) With {.Betrieb = betrieb, .Jahr = 2024,
                .Tierart = New Stammdaten.Tierarten.Tierart(402, "R", 29, 1, 1.3, "Milchkühe", "mvgo1", Stammdaten.Tierarten.WeidetierNDS.Milchkühe), .Anzahl = 35,
                .Haltungsform = New Stammdaten.HaltungsFormen().GetList().First(), .Weidetage = 120, .Weidestunden = 6}}

        Dim pfad = New ProFluraPrint.Tierbestand("Jahrestierbestand.pdf").Create(liste)

        Dim seiten = PdfLesen.Seiten(pfad)
        Assert.Single(seiten)
        Assert.Contains("Tierbestand 2024", seiten(0))
        ' The contact's surname comes before its first name, both from NeuerBetrieb.
        Assert.Contains("Hofmann Anna", seiten(0))
        Assert.Contains("Milchkühe 35", seiten(0))
        ' Weidetage and Weidestunden are expected as "120 Tage 6 h/Tag".
        Assert.Contains("120 Tage 6 h/Tag", seiten(0))
    End Sub

End Class
