''' <summary>
''' Booking validation: every booking view model checks its inputs with Prüfen.WertCheck and
''' Prüfen.ObjektCheck and enables saving only when all checks pass.
''' </summary>
Public Class PruefenTests

    <Fact>
    Public Sub LeereEingabeIstNurErlaubtWennLeerwerteErlaubtSind()
        Dim Meldung As String = ""
        Assert.False(Prüfen.WertCheck(Nothing, Meldung))
        Assert.Equal("Eingabe erforderlich", Meldung)
        Meldung = ""
        Assert.False(Prüfen.WertCheck("  ", Meldung))
        Assert.Equal("Eingabe erforderlich", Meldung)
        Meldung = ""
        Assert.True(Prüfen.WertCheck("", Meldung, 0, True, True))
        Assert.Equal("", Meldung)
    End Sub

    ''' <summary>
    ''' Amounts and prices must be above zero (vmMD, vmNmin, vmSonstige); a purpose text needs three
    ''' characters (vmSonstige).
    ''' </summary>
    <Fact>
    Public Sub MengeMussGroesserNullUndTextLangGenugSein()
        Dim Meldung As String = ""
        Assert.True(Prüfen.WertCheck(2.5, Meldung, 0, True))
        Assert.False(Prüfen.WertCheck(0, Meldung, 0, True))
        Assert.Equal("Eingabe größer Null erforderlich", Meldung)
        Assert.False(Prüfen.WertCheck(-3, Meldung, 0, True))

        Meldung = ""
        Assert.False(Prüfen.WertCheck("ab", Meldung, 3))
        Assert.Equal("Eingabe zu kurz (mindestens 3 Zeichen)", Meldung)
        Assert.True(Prüfen.WertCheck("abc", Meldung, 3))
    End Sub

    <Fact>
    Public Sub NichtNumerischeMengeIstUngueltig()
        Dim Meldung As String = ""
        Assert.False(Prüfen.WertCheck("viel", Meldung, 0, True))
        Assert.Equal("ungültig", Meldung)
    End Sub

    <Fact>
    Public Sub HoechstwertSelbstIstErlaubt()
        Dim Meldung As String = ""
        Assert.True(Prüfen.WertCheck(100, Meldung, 0, False, False, 100))
        Assert.False(Prüfen.WertCheck(100.5, Meldung, 0, False, False, 100))
        Assert.Equal("Wert zu groß", Meldung)
    End Sub

    ''' <summary>
    ''' The EC stage of a booking must be one of the codes of the crop's catalogue (VMBuchen "EC").
    ''' </summary>
    <Fact>
    Public Sub EcStadiumMussImKatalogSein()
        Dim Erlaubt As New List(Of Integer) From {0, 31, 32, 65}
        Dim Meldung As String = ""
        Assert.True(Prüfen.WertCheck("31", Meldung, 1, False, False, Nothing, Erlaubt))
        Assert.False(Prüfen.WertCheck("33", Meldung, 1, False, False, Nothing, Erlaubt))
        Assert.Equal("Ungültiger Wert", Meldung)
    End Sub

    ''' <summary>
    ''' An optional code (empty input allowed) may stay empty even when a catalogue is given.
    ''' </summary>
    <Fact>
    Public Sub LeererOptionalerKatalogwertIstErlaubt()
        Dim Erlaubt As New List(Of Integer) From {0, 31, 32, 65}
        Dim Meldung As String = ""
        Assert.True(Prüfen.WertCheck("", Meldung, 0, False, True, Nothing, Erlaubt))
        Assert.Equal("", Meldung)
    End Sub

    <Fact>
    Public Sub AuswahlFehltBisEinEintragGewaehltIst()
        Dim Meldung As String = "alt"
        Assert.False(Prüfen.ObjektCheck(Nothing, Meldung))
        Assert.Equal("Eintrag wählen", Meldung)
        Assert.True(Prüfen.ObjektCheck(New Object, Meldung))
        Assert.Equal("", Meldung)
    End Sub
End Class
