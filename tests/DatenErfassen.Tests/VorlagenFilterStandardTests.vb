Imports Datenmodel.Buchen
Imports Datenmodel.GrundDaten.KulturGruppen

''' <summary>
''' The plant-protection detail leaves its template filter at the default area, so the default must
''' be the area its saved templates carry.
''' </summary>
Public Class VorlagenFilterStandardTests

    <Fact>
    Public Sub StandardbereichZeigtGespeichertePflanzenschutzvorlagen()
        Dim Weizen As New KulturGruppe(Nothing)
        Dim Filter As New VorlagenFilter With {.KulturGruppe = Weizen}

        Assert.True(Filter.Filter(New Sammelbuchung(Nothing, BuchungsBereich.VorlagePflanzenschutz) With {.VorlageKulturgruppe = Weizen}))
    End Sub
End Class
