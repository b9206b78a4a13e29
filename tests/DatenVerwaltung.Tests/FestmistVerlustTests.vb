Imports Datenmodel.GrundDaten
Imports Datenmodel.SharedTypes
Imports DatenVerwaltung.Betriebsmittel.WDRechner

Partial Public Class WirtschaftsduengerTests

    ''' <summary>
    ''' Solid dung (housing 2) goes to the solid-manure entry, so its storage and spreading losses
    ''' take the manure coefficients, as deep litter does: 10 cows × 12 units × 20 and × 5.
    ''' </summary>
    <Fact>
    Public Sub FestmistVerlusteNachMistwerten()
        Dim Tier = Kuh("mvgo1")
        Tier.DungInfo.GülleLagerVerlust = 10
        Tier.DungInfo.GülleAusVerlust = 15
        Tier.DungInfo.MistLagerVerlust = 20
        Tier.DungInfo.MistAusVerlust = 5
        Dim Rechner As New WDBerechnen
        Rechner.BestandsListe.Add(New Tierbestandsdaten.Tierbestand(Nothing) With {.Tierart = Tier, .Anzahl = 10,
                                  .Haltungsform = Haltung(2)})
        Rechner.Rechnen()

        Dim Mist = Rechner.WDListe.Single(Function(w) w.Typ = WDünger.DungTyp.Festmist)
        Assert.Equal(2400.0, Mist.LagerVerlust, 6)
        Assert.Equal(600.0, Mist.AusVerlust, 6)
    End Sub
End Class
