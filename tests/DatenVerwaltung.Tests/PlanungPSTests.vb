Imports Datenmodel
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Buchen
Imports Datenmodel.GrundDaten
Imports DatenVerwaltung.Planung

''' <summary>
''' A planned plant-protection booking is rated against the product's maximum number of
''' applications; its amount and active substance come from all matching details of the booking.
''' </summary>
Public Class PlanungPSTests
    Inherits DeutscheKultur

    <Fact>
    Public Sub GeplanteAnwendungZaehltAlleDetailsUndRundetDieAnzahl()
        Dim DModell = DatenModell()
        Dim Feld As New Schlaege.Schlag(DModell.Grunddaten.Schlaege) With {.Id = Guid.NewGuid, .Name = "Breite", .Flaeche = 3}
        Dim Wirkstoff As New PSWirkstoffe.PSwirkstoff(Nothing) With {.Id = Guid.NewGuid}
        Dim Mittel As New PsMittel(Nothing) With {.Id = Guid.NewGuid, .Name = "Fungizid"}
        Mittel.WirkstoffListe.Add(New PSWirkstoffGehalte.PSWirkstoffGehalt(Nothing) With {.Wirkstoff = Wirkstoff, .Menge = 0.5})
        Dim Indikation As New PsIndikation(Nothing) With {.MaxAnwendung = 2}
        Dim Buchung As New Sammelbuchung(Nothing)
        Buchung.Details.Add(New PsDetail(Nothing) With {.Mittel = Mittel, .Ind1 = Indikation, .Menge = 1})
        Buchung.Details.Add(New PsDetail(Nothing) With {.Mittel = Mittel, .Ind1 = Indikation, .Menge = 2})
        ' 1 ha of the 3 ha field: one third of an application.
        Dim Zuordnung As New BuchungsZuordnung(Nothing) With {.Schlag = Feld, .Teilflaeche = 1, .Sammelbuchung = Buchung}
        Dim Planung As New VmMittelPlanung With {.PSMittel = Mittel, .Zuordnung = Zuordnung}

        ' 1.67 booked plus 1/3 planned is 2.0 at one decimal, which is the maximum.
        Planung.Bewerten(1.67)
        Assert.Equal(2, Planung.Bewertung)
        Assert.Equal(1.0, Planung.Menge, 6)                 ' (1 + 2) x 1/3
        Assert.Equal(1.5, Wirkstoffe(Planung)(Wirkstoff), 6)      ' 0.5 x (1 + 2)

        ' Rating again gives the same totals.
        Planung.Bewerten(1.67)
        Assert.Equal(1.5, Wirkstoffe(Planung)(Wirkstoff), 6)
    End Sub

    ''' <summary>The view model keeps its active substance totals in a Friend field.</summary>
    Private Shared Function Wirkstoffe(Planung As VmMittelPlanung) As Dictionary(Of PSWirkstoffe.PSwirkstoff, Double)
        Return CType(GetType(VmMittelPlanung).GetField("WSmap", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Planung), Dictionary(Of PSWirkstoffe.PSwirkstoff, Double))
    End Function
End Class
