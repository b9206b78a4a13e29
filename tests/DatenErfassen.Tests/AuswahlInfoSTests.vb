Imports Datenmodel.GrundDaten.Schlaege

''' <summary>
''' Area sums of the field page: first use (NutzNummer 0) and follow-up uses, and the sum of the
''' fields chosen on the map.
''' </summary>
Public Class AuswahlInfoSTests

    Private Shared Function Feld(NutzNummer As Integer, Flaeche As Double) As Schlag
        Return New Schlag(Nothing) With {.NutzNummer = NutzNummer, .Flaeche = Flaeche}
    End Function

    <Fact>
    Public Sub ErstUndFolgenutzungWerdenGetrenntSummiert()
        Dim Info As New AuswahlInfoS
        Info.Auswerten(New List(Of Schlag) From {Feld(0, 2), Feld(0, 3), Feld(1, 1.5), Feld(2, 0.5)})

        Assert.Equal(5.0, Info.FlächeErst)
        Assert.Equal(2, Info.AnzahlErst)
        Assert.Equal(2.0, Info.FlächeWeiter)
        Assert.Equal(2, Info.AnzahlWeiter)
        Assert.True(Info.HatWeitere)

        ' A later list without follow-up uses leaves no stale totals behind.
        Info.Auswerten(New List(Of Schlag) From {Feld(0, 4)})
        Assert.Equal(4.0, Info.FlächeErst)
        Assert.Equal(0.0, Info.FlächeWeiter)
        Assert.Equal(0, Info.AnzahlWeiter)
        Assert.False(Info.HatWeitere)
    End Sub

    <Fact>
    Public Sub GewaehlteSchlaegeWerdenSummiert()
        Dim Info As New AuswahlInfoS
        Info.MultiSchläge(New ObjectModel.ObservableCollection(Of Schlag) From {Feld(0, 2.25), Feld(1, 1.5)})
        Assert.True(Info.HatWahl)
        Assert.Equal(3.75, Info.WahlFläche)
        Assert.Equal(2, Info.WahlAnzahl)

        Info.MultiSchläge(New ObjectModel.ObservableCollection(Of Schlag))
        Assert.False(Info.HatWahl)
    End Sub
End Class
