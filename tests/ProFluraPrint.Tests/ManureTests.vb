Imports Datenmodel
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Betriebsmittel.WDZuAbgaengeMengen

''' <summary>
''' Delivery note and account sheet of farm manure (Lieferschein, Kontenblatt).
''' </summary>
Public Class ManureTests
    Inherits BerichtTest

    ''' <summary>
    ''' The farms play different roles: hof supplies and receives, biogas is a partner, and nachbar
    ''' is partner or carrier.
    ''' </summary>
    Private ReadOnly hof As GrundDaten.Betriebe.Betrieb = NeuerBetrieb("Hofmann")
    Private ReadOnly biogas As GrundDaten.Betriebe.Betrieb = NeuerBetrieb("Biogas Süd")
    Private ReadOnly nachbar As GrundDaten.Betriebe.Betrieb = NeuerBetrieb("Nachbar")

    ''' <summary>
    ''' Per m³: 4 kg N, 2 kg P2O5, 5 kg K2O at 8 % dry matter.
    ''' </summary>
    Private ReadOnly guelle As New WirtschaftsDuenger(Nothing) With {
        .Name = "Rindergülle", .DosierEH = Einheit(21), .NGehalt = 4, .PGehalt = 2, .KGehalt = 5, .TS = 8, .NTier = 100}

    ''' <summary>
    ''' This builds a movement of the shared manure from von to an. The new Guid is needed because
    ''' the movement lists are keyed by Id. Nutrient fields left unset on the booking fall back to
    ''' the product's values, as the assertions below expect.
    ''' </summary>
    Private Function Bewegung(von As GrundDaten.Betriebe.Betrieb, an As GrundDaten.Betriebe.Betrieb, datum As Date, menge As Double) As WdZuAbgangMenge
        Return New WdZuAbgangMenge(Nothing) With {.Id = Guid.NewGuid, .Mittel = guelle, .Lieferant = von, .Aufnehmer = an, .Datum = datum, .Menge = menge}
    End Function

    <Fact>
    Public Sub LieferscheinNimmtGehaltDerBuchungVorDemDesMittels()
        Dim b = Bewegung(hof, biogas, #5/3/2024#, 20)
        ' The booking's own N content overrides the product's 4.
        b.NGehalt = 3
        b.Transporteur = nachbar

        ' Passing False prints a delivery note that names the recipient and carrier.
        Dim seiten = PdfLesen.Seiten(New ProFluraPrint.Lieferschein("Lieferschein.pdf").create(b, False))

        Assert.Single(seiten)
        Dim text = seiten(0)
        Assert.Contains("Lieferschein", text)
        Assert.DoesNotContain("Annahmeschein", text)
        Assert.Contains("Empfänger Biogas Süd", text)
        Assert.Contains("Beförderer Nachbar", text)
        Assert.Contains("Rindergülle", text)
        Assert.Contains("3 kg/m³", text)        ' the booking's N, not the product's 4
        Assert.Contains("60 kg", text)          ' 20 m³ × 3 kg total N
    End Sub

    <Fact>
    Public Sub AnnahmescheinNenntDenLieferanten()
        ' Passing True prints an acceptance note that names the supplier instead of the recipient.
        Dim text = PdfLesen.Seiten(New ProFluraPrint.Lieferschein("Lieferschein.pdf").create(Bewegung(nachbar, hof, #5/3/2024#, 20), True))(0)

        Assert.Contains("Annahmeschein", text)
        Assert.Contains("Lieferant Nachbar", text)
        Assert.DoesNotContain("Empfänger Hofmann", text)
        ' Here the booking sets no N content.
        Assert.Contains("80 kg", text)          ' 20 m³ × the product's 4 kg N
    End Sub

    <Fact>
    Public Sub KontenblattSaldiertAufnahmeUndAbgabeImZeitraum()
        ' The shared movement list is emptied so bookings left by other tests do not enter the
        ' balance.
        Dim liste = LeereBewegungsListe()
        Dim zu = Bewegung(biogas, hof, #3/1/2024#, 10)
        zu.NGehalt = 5                          ' 10 × 5 = 50 kg N, 20 kg P2O5, 50 kg K2O
        Dim ab = Bewegung(hof, nachbar, #6/1/2024#, 4)
        ab.TS = 4                               ' half the product's dry matter: 4 × 4 × 0.5 = 8 kg N
        ' This delivery falls after the period end of 31.12.2024, so it must be left out.
        Dim spaeter = Bewegung(hof, nachbar, #2/1/2025#, 777)
        For Each b In {zu, ab, spaeter}
            liste.Add(b.Id.Value, b)
        Next

        ' This partner is not one of the test farms. The assertions still expect bookings with
        ' both biogas and nachbar, unlike the partner test below.
        Dim pfad = New ProFluraPrint.Kontenblatt("Kontenblatt.pdf").create(hof, New GrundDaten.Betriebe.Betrieb(Nothing) With {.Id = Guid.Empty}, #1/1/2024#, #12/31/2024#, False)

        Dim text = PdfLesen.Seiten(pfad)(0)
        Assert.Contains("Aufnahme", text)
        Assert.Contains("Abgabe", text)
        Assert.Contains("Saldo Zu- und Abgang", text)
        Assert.Contains("50 kg", text)
        Assert.Contains("8 kg", text)
        ' P2O5 is 20 − 4×2×0.5 = 16 kg and K2O is 50 − 4×5×0.5 = 40 kg, so the halved dry matter
        ' scales every nutrient.
        Assert.Contains("42 kg 16 kg 40 kg", text)   ' N, P2O5, K2O received minus delivered
        Assert.Contains("Saldo Zu- und Abgang 6 m³(t)", text)   ' 10 m³ received minus 4 m³ delivered
        Assert.DoesNotContain("777", text)           ' the 2025 delivery lies outside the period
    End Sub

    <Fact>
    Public Sub KontenblattZeigtNurBuchungenDesPartners()
        Dim liste = LeereBewegungsListe()
        Dim zu = Bewegung(biogas, hof, #3/1/2024#, 10)
        Dim ab = Bewegung(hof, nachbar, #6/1/2024#, 7)
        For Each b In {zu, ab}
            liste.Add(b.Id.Value, b)
        Next

        ' With nachbar as partner, only hof's delivery to nachbar remains.
        Dim text = PdfLesen.Seiten(New ProFluraPrint.Kontenblatt("Kontenblatt.pdf").create(hof, nachbar, #1/1/2024#, #12/31/2024#, False))(0)

        Assert.Contains("Nachbar", text)
        Assert.DoesNotContain("Biogas", text)
        Assert.Contains("-28 kg", text)              ' nothing received from the partner, 7 × 4 kg N delivered
    End Sub

End Class
