Imports DatenVerwaltung
Imports Datenmodel.Stammdaten

''' <summary>
''' The shared input checks that the part's edit dialogs run for every bound field.
''' </summary>
Public Class PruefenTests
    Inherits DeutscheKultur

    <Fact>
    Public Sub PflichtfeldUndMindestlaenge()
        Dim Meldung As String = ""
        ' A single blank counts as empty input.
        Assert.False(Prüfen.WertCheck(" ", Meldung))
        Assert.Equal("Eingabe erforderlich", Meldung)
        Meldung = ""
        ' PrüfTyp.Name brings the three-character minimum, so "ab" fails and "abc" passes.
        Assert.False(Prüfen.WertCheck("ab", Meldung, PrüfTyp.Name))
        Assert.Equal("Eingabe zu kurz (mindestens 3 Zeichen)", Meldung)
        Meldung = ""
        Assert.True(Prüfen.WertCheck("abc", Meldung, PrüfTyp.Name))
        ' With the fifth argument True, an empty string passes and leaves the message empty.
        Assert.True(Prüfen.WertCheck("", Meldung, 0, False, True))
        Assert.Equal("", Meldung)
    End Sub

    ''' <summary>
    ''' The upper bound is rounded to six decimals before the comparison.
    ''' </summary>
    <Fact>
    Public Sub ObergrenzeGroesserNullLaengeUndZahl()
        Dim Meldung As String = ""
        ' The bound 2.0000004 rounds to 2.000000, so 2 passes, while 2.0000001 lies above the
        ' rounded bound and fails.
        Assert.True(Prüfen.WertCheck(2, Meldung, 0, True, False, 2.0000004))
        Assert.False(Prüfen.WertCheck(2.0000001, Meldung, 0, True, False, 2.0000004))
        Assert.Equal("Wert zu groß", Meldung)
        ' The message is not reset between these checks, and each failing check overwrites it.
        Assert.False(Prüfen.WertCheck(0, Meldung, 0, True))
        Assert.Equal("Eingabe größer Null erforderlich", Meldung)
        ' The seventh argument caps the length at 5, and an eighth argument of True admits digits
        ' only.
        Assert.False(Prüfen.WertCheck("abcdef", Meldung, 0, False, False, Nothing, 5))
        Assert.Equal("Wert zu lange", Meldung)
        Assert.False(Prüfen.WertCheck("12a", Meldung, 0, False, False, Nothing, 0, True))
        Assert.Equal("Nur Zahlen", Meldung)
        Assert.False(Prüfen.WertCheck("viel", Meldung, 0, True))
        Assert.Equal("ungültig", Meldung)
    End Sub

    <Fact>
    Public Sub EinheitMussGewaehltUndGleicherArtSein()
        Dim Liste As New Einheiten
        Dim Meldung As String = ""
        ' WertCheck reports the unit from getEinheit(0) as no choice made.
        Assert.False(Prüfen.WertCheck(Liste.getEinheit(0), Meldung))
        Assert.Equal("Einheit wählen", Meldung)
        Dim kg = Liste.getEinheit("kg"), t = Liste.getEinheit("t"), l = Liste.getEinheit("l")
        Meldung = ""
        ' Here the sixth argument is a unit to compare with: kg and t are of the same kind, kg and
        ' l are not.
        Assert.True(Prüfen.WertCheck(kg, Meldung, 0, False, False, t))
        Assert.False(Prüfen.WertCheck(kg, Meldung, 0, False, False, l))
        Assert.Equal("Einheiten angleichen", Meldung)
    End Sub

    <Fact>
    Public Sub AuswahlUndUhrzeit()
        Dim Meldung As String = ""
        Assert.False(Prüfen.ObjektCheck(Nothing, Meldung))
        Assert.Equal("Eintrag wählen", Meldung)
        Assert.True(Prüfen.ObjektCheck(New Object, Meldung))
        Assert.Equal("", Meldung)
        ' Hours may have one digit but minutes need two, and 24:00 is out of range. Nothing is
        ' reported as missing input rather than as a format error.
        Assert.True(Prüfen.UhrzeitCheck("7:05", Meldung))
        Assert.True(Prüfen.UhrzeitCheck("23:59", Meldung))
        Assert.False(Prüfen.UhrzeitCheck("24:00", Meldung))
        Assert.Equal("Uhrzeitformat", Meldung)
        Assert.False(Prüfen.UhrzeitCheck("7:5", Meldung))
        Assert.False(Prüfen.UhrzeitCheck(Nothing, Meldung))
        Assert.Equal("Eingabe erforderlich", Meldung)
    End Sub

    <Fact>
    Public Sub NegativeZahlIstNichtGroesserNull()
        Dim Meldung As String = ""
        ' A negative value fails the same check as zero, with the same message.
        Assert.False(Prüfen.WertCheck(-5, Meldung, 0, True))
        Assert.Equal("Eingabe größer Null erforderlich", Meldung)
    End Sub
End Class
