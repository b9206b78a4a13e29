Imports Datenmodel.Buchen
Imports Datenmodel.GrundDaten.KulturGruppen

''' <summary>
''' Booking templates offered in a booking dialog: shown templates of the dialog's area and crop
''' group only.
''' </summary>
Public Class VorlagenFilterTests

    <Fact>
    Public Sub NurAngezeigteVorlagenDesBereichsUndDerKulturgruppe()
        ' The two crop groups are built alike and differ only in being separate objects.
        Dim Weizen As New KulturGruppe(Nothing)
        Dim Raps As New KulturGruppe(Nothing)
        Dim Filter As New VorlagenFilter With {.KulturGruppe = Weizen, .Bereich = BuchungsBereich.Pflanzenschutz}

        ' Each rejected case changes one thing from the accepted one: the area, the crop group,
        ' the deleted flag, and finally an object that is no Sammelbuchung at all.
        Assert.True(Filter.Filter(New Sammelbuchung(Nothing, BuchungsBereich.Pflanzenschutz) With {.VorlageKulturgruppe = Weizen}))
        Assert.False(Filter.Filter(New Sammelbuchung(Nothing, BuchungsBereich.Mineraldüngung) With {.VorlageKulturgruppe = Weizen}))
        Assert.False(Filter.Filter(New Sammelbuchung(Nothing, BuchungsBereich.Pflanzenschutz) With {.VorlageKulturgruppe = Raps}))
        Assert.False(Filter.Filter(New Sammelbuchung(Nothing, BuchungsBereich.Pflanzenschutz) With {.VorlageKulturgruppe = Weizen, .geloescht = True}))
        Assert.False(Filter.Filter(Weizen))
    End Sub
End Class
