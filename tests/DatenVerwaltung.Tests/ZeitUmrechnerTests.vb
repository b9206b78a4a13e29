Imports DatenVerwaltung.MaschinenVerwaltung

''' <summary>
''' The working time of a machine combination in h:mm, decimal hours and hectares per hour.
''' </summary>
Public Class ZeitUmrechnerTests
    Inherits DeutscheKultur

    <Fact>
    Public Sub StundenUndMinutenWerdenUmgerechnet()
        Dim z As New ZeitUmrechner
        Dim Meldungen As Integer
        AddHandler z.ZeitVerändert, Sub() Meldungen += 1
        z.ZeitStr = "1:30"
        Assert.Equal("1,5", z.DezimalZeit)
        Assert.Equal("0,67", z.HaZeit)
        Assert.Equal(1, Meldungen)
        ' Only the first two minute digits count; a dot or comma also separates the minutes.
        z.ZeitStr = "1.305"
        Assert.Equal("1,5", z.DezimalZeit)
    End Sub

    <Fact>
    Public Sub DezimalUndFlaechenzeitFuellenDieAnderen()
        Dim z As New ZeitUmrechner
        z.HaZeit = "4"
        Assert.Equal("0,25", z.DezimalZeit)
        Assert.Equal("0:15", z.ZeitStr)
        z.DezimalZeit = "2,25"
        Assert.Equal("2:15", z.ZeitStr)
        Assert.Equal("0,44", z.HaZeit)
    End Sub

    <Fact>
    Public Sub NullLeertAlleFelder()
        Dim z As New ZeitUmrechner With {.DezimalZeit = "2"}
        z.HaZeit = "0"
        Assert.Equal("", z.DezimalZeit)
        Assert.Equal("", z.ZeitStr)
        Assert.Equal("", z.HaZeit)
    End Sub
End Class
