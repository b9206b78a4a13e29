Imports Datenmodel.Buchen
Imports Datenmodel.GrundDaten.KulturGruppen
Imports Datenmodel.GrundDaten.Kulturen
Imports Datenmodel.GrundDaten.MaschinenKombinationen
Imports Datenmodel.GrundDaten.Mitarbeitende
Imports Datenmodel.Stammdaten

''' <summary>
''' The lists of the booking dialog (VMBuchen): employees, machine combinations and EC stages.
''' </summary>
Public Class BuchungsdialogFilterTests

    ''' <summary>
    ''' Each call builds a distinct employee with a fresh Id and no parent list. Only the two flags
    ''' under test are set, and every other property keeps its default.
    ''' </summary>
    Private Shared Function Mitarbeiter(Optional PSRecht As Boolean = False, Optional Universal As Boolean = False) As Mitarbeiter
        Return New Mitarbeiter(Nothing) With {.Id = Guid.NewGuid, .PSRecht = PSRecht, .Universal = Universal}
    End Function

    <Fact>
    Public Sub PflanzenschutzBrauchtSachkundigeMitarbeiter()
        ' With BrauchtPS set, an employee passes only with PSRecht. The next lines show that a
        ' deleted employee fails even with PSRecht.
        Dim Filter As New VMBuchen.MitarbeiterFilter With {.BrauchtPS = True}
        Assert.True(Filter.Filter(Mitarbeiter(PSRecht:=True)))
        Assert.False(Filter.Filter(Mitarbeiter(PSRecht:=False)))
        Assert.False(Filter.Filter(New Mitarbeiter(Nothing) With {.Id = Guid.NewGuid, .PSRecht = True, .geloescht = True}))
        ' The placeholder employees of the default data never appear.
        Assert.False(Filter.Filter(New Mitarbeiter(Nothing) With {.Id = Guid.Parse("aaaaaaaa-aaaa-aaaa-0017-000000000001"), .PSRecht = True}))
    End Sub

    ''' <summary>
    ''' Universal employees are offered only for orders; the employee the booking already has is
    ''' always offered.
    ''' </summary>
    <Fact>
    public Sub UniversalMitarbeiterNurFuerAuftraege()
        ' This universal employee has no PSRecht. A default filter hides it, and setting Universal
        ' on the same filter instance makes it pass.
        Dim Alle = Mitarbeiter(Universal:=True)
        Dim Filter As New VMBuchen.MitarbeiterFilter
        Assert.False(Filter.Filter(Alle))
        Filter.Universal = True
        Assert.True(Filter.Filter(Alle))

        ' The booking's own employee passes although it is deleted and lacks PSRecht while
        ' BrauchtPS is set, so RefMitarbeiter outranks both checks.
        Dim Alt As New Mitarbeiter(Nothing) With {.Id = Guid.NewGuid, .geloescht = True}
        Filter = New VMBuchen.MitarbeiterFilter With {.BrauchtPS = True, .RefMitarbeiter = Alt}
        Assert.True(Filter.Filter(Alt))
    End Sub

    ''' <summary>
    ''' The combination's Einsatzbereich is a master-data element whose Id is the area, so the area
    ''' is the only thing these tests vary.
    ''' </summary>
    Private Shared Function Kombi(Bereich As BuchungsBereich) As MaschinenKombi
        Return New MaschinenKombi(Nothing) With {.Id = Guid.NewGuid, .Einsatzbereich = New StammdatenMaster.StammdatenElement With {.Id = Bereich}}
    End Function

    ''' <summary>
    ''' Plant protection and mineral fertilising share their machine combinations; other areas see
    ''' only their own.
    ''' </summary>
    <Fact>
    Public Sub MaschinenDesBereichsUndDesPartnerbereichs()
        ' The pairing works both ways: Pflanzenschutz mode accepts Mineraldüngung, and
        ' Mineraldüngung mode accepts Pflanzenschutz below.
        Dim PS As New VMBuchen.MaschinensatzFilter With {.Erfassungsmodus = BuchungsBereich.Pflanzenschutz}
        Assert.True(PS.Filter(Kombi(BuchungsBereich.Pflanzenschutz)))
        Assert.True(PS.Filter(Kombi(BuchungsBereich.Mineraldüngung)))
        Assert.False(PS.Filter(Kombi(BuchungsBereich.Mechanisch)))

        Dim MD As New VMBuchen.MaschinensatzFilter With {.Erfassungsmodus = BuchungsBereich.Mineraldüngung}
        Assert.True(MD.Filter(Kombi(BuchungsBereich.Pflanzenschutz)))

        ' Ernte has no partner area, so a Pflanzenschutz combination stays hidden here.
        Dim Ernte As New VMBuchen.MaschinensatzFilter With {.Erfassungsmodus = BuchungsBereich.Ernte}
        Assert.True(Ernte.Filter(Kombi(BuchungsBereich.Ernte)))
        Assert.False(Ernte.Filter(Kombi(BuchungsBereich.Pflanzenschutz)))
    End Sub

    <Fact>
    Public Sub HandarbeitDienstleisterUndEntfaelltNurWennFreigeschaltet()
        ' Both combinations are Mechanisch while the filter is in Ernte mode. After the switches
        ' they pass on their flag alone, despite the area mismatch.
        Dim Hand = Kombi(BuchungsBereich.Mechanisch)
        Hand.Handarbeit = True
        Dim Lohn = Kombi(BuchungsBereich.Mechanisch)
        Lohn.Dienstleister = True
        Dim Filter As New VMBuchen.MaschinensatzFilter With {.Erfassungsmodus = BuchungsBereich.Ernte}
        Assert.False(Filter.Filter(Hand))
        Assert.False(Filter.Filter(Lohn))
        Filter.ShowHandarbeit = True
        Filter.ShowDienstleister = True
        Assert.True(Filter.Filter(Hand))
        Assert.True(Filter.Filter(Lohn))

        ' A dynamic combination of the filter's own area stays hidden even with both switches on.
        Dim Dynamisch = Kombi(BuchungsBereich.Ernte)
        Dynamisch.IstDynamisch = True
        Assert.False(Filter.Filter(Dynamisch))
    End Sub

    ''' <summary>
    ''' Fruit crops hide the EC stages 1 to 49; stages of 100 and above are never offered.
    ''' </summary>
    <Fact>
    Public Sub EcStadienDesKatalogs()
        ' The catalogue must match and the stage must stay below 100. Stage 31 of 150 passes, the
        ' same stage of 151 fails, and stage 101 of 150 fails.
        Dim Acker As New VMBuchen.EcCodeFilter With {.Katalog = 150}
        Assert.True(Acker.Filter(New BBCHCodes.BBCHcode(150031, 31, 150, "Stadium 31")))
        Assert.False(Acker.Filter(New BBCHCodes.BBCHcode(151031, 31, 151, "Stadium 31")))
        Assert.False(Acker.Filter(New BBCHCodes.BBCHcode(150101, 101, 150, "Stadium 101")))

        ' For fruit crops stage 31 falls in the hidden range 1 to 49, while 0 below it and 65
        ' above it still pass.
        Dim Obst As New VMBuchen.EcCodeFilter With {.Katalog = 150, .IstObst = True}
        Assert.False(Obst.Filter(New BBCHCodes.BBCHcode(150031, 31, 150, "Stadium 31")))
        Assert.True(Obst.Filter(New BBCHCodes.BBCHcode(150000, 0, 150, "Stadium 0")))
        Assert.True(Obst.Filter(New BBCHCodes.BBCHcode(150065, 65, 150, "Stadium 65")))
    End Sub

    ''' <summary>
    ''' The crop's category comes from its group. Both text arguments of KulturKategorie get the
    ''' same letter, and IstContainer is the only other setting.
    ''' </summary>
    Private Shared Function Kultur(Kategorie As String, Optional Container As Boolean = False) As Kultur
        Dim Gruppe As New KulturGruppe(Nothing) With {.KulturKategorie = New KulturKategorien.KulturKategorie(1, Kategorie, Kategorie)}
        Return New Kultur(Nothing) With {.Kulturgruppe = Gruppe, .IstContainer = Container}
    End Function

    ''' <summary>
    ''' A new planting (set) offers the shown vegetable crops (category G) that are not containers.
    ''' </summary>
    <Fact>
    Public Sub NeuerSatzBietetGemuesekulturenOhneContainer()
        ' Each rejected case breaks exactly one condition: category G, no container, not deleted.
        Dim Filter As New VmNeuerSatz.KulturFilter
        Assert.True(Filter.Filter(Kultur("G")))
        Assert.False(Filter.Filter(Kultur("A")))
        Assert.False(Filter.Filter(Kultur("G", Container:=True)))
        Dim Verborgen = Kultur("G")
        Verborgen.geloescht = True
        Assert.False(Filter.Filter(Verborgen))
    End Sub
End Class
