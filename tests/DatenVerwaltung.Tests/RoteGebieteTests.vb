Imports System.Collections.ObjectModel
Imports Datenmodel
Imports Datenmodel.GrundDaten
Imports DatenVerwaltung.Duengebedarf

''' <summary>
''' Fields in nitrate zones: the N requirement is cut to 80 %; a farm may move the factor per field
''' as long as the extra N stays balanced by reductions elsewhere.
''' </summary>
Public Class RoteGebieteTests
    Inherits DeutscheKultur

    ''' <summary>A 10 ha field whose latest calculation needs 200 kg N/ha.</summary>
    Private Shared Function Zeile() As VmRoterSchlag
        Dim DModell = DatenModell()
        Dim Kultur As New Kulturen.Kultur(Nothing) With {.Id = Guid.NewGuid, .Name = "Winterweizen"}
        Dim Feld As New Schlaege.Schlag(DModell.Grunddaten.Schlaege) With {.Id = Guid.NewGuid, .Name = "Breite", .Flaeche = 10, .Hauptkultur = Kultur, .Nitratgebiet = True}
        Feld.Duegebedarfsrechnugen = New ObservableCollection(Of DungBedarfswerte.DuengeBedarf) From {
            New DungBedarfswerte.DuengeBedarf(Nothing) With {.Schlag = Feld, .NBedarf100 = 200, .Reduzierung = 80, .Datum = #3/1/2024#}}
        Return New VmRoterSchlag With {.Schlag = Feld}
    End Function

    <Fact>
    Public Sub MehrDuengenGibtZuschlagJeHektar()
        Dim z = Zeile()
        Dim Wechsel As Integer
        AddHandler z.FaktorWechsel, Sub() Wechsel += 1
        Assert.Equal(80, z.Faktor)
        Assert.Equal(160.0, z.Nkorrigert.Value, 6)
        Assert.Equal(0.0, z.NDifferenz, 6)

        z.Faktor = 90
        Assert.Equal(-10S, z.RWert)
        Assert.Equal("mehr düngen", z.RText)
        Assert.Equal(180.0, z.Nkorrigert.Value, 6)
        Assert.Equal(20.0, z.NDifferenz, 6)
        Assert.Equal(200, z.NkorrGes)
        Assert.True(z.Verändert)
        Assert.Equal(1, Wechsel)

        z.Faktor = 70
        Assert.Equal("weniger düngen", z.RText)
        Assert.Equal(-20.0, z.NDifferenz, 6)
    End Sub

    ''' <summary>
    ''' Optimising sets the factor just above what is already applied, at most 100 %.
    ''' </summary>
    <Fact>
    Public Sub OptimierenRichtetSichNachDerGeduengtenMenge()
        Dim z = Zeile()
        z.NGedüngt = 150
        z.OnOptimeren()
        Assert.Equal(76, z.Faktor)
        Assert.Equal(152.0, z.Nkorrigert.Value, 6)
        z.NGedüngt = 250
        z.OnOptimeren()
        Assert.Equal(100, z.Faktor)
    End Sub
End Class
