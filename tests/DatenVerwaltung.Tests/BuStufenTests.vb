Imports Datenmodel
Imports Datenmodel.GrundDaten
Imports DatenVerwaltung.Boden

''' <summary>
''' Content-class thresholds per soil group: resetting puts the stored values back on show.
''' </summary>
Public Class BuStufenTests
    Inherits DeutscheKultur

    ''' <summary>
    ''' A group's classes edited in the dialog but not saved are dropped by the reset, so confirming
    ''' afterwards cannot write the old edit over the stored values.
    ''' </summary>
    <Fact>
    Public Sub ZuruecksetzenVerwirftUngespeicherteAenderung()
        Dim DModell = Daten.createInstance(False)
        If DModell.Grunddaten.BUSufen Is Nothing Then DModell.Grunddaten.BUSufen = New BUStufenDaten(DModell)
        Dim Gruppe = DModell.Stammdaten.BodenartGruppe.GetElement(2)
        Dim Stufen = {"A", "B", "C", "D"}.Select(Function(s) New BUStufenDaten.BUStufe(DModell.Grunddaten.BUSufen) With {
                                                      .Id = Guid.NewGuid, .Stufe = s, .PSchwelle = 7, .BodenartGruppe = Gruppe}).ToList
        For Each s In Stufen
            DModell.Grunddaten.BUSufen.StufenListe.Add(s.Id.Value, s)
        Next
        Try
            Dim vm As New vmBuStufen
            vm.AWerte.PSchwelle = 99
            vm.OnBUStufenReset()
            Assert.Equal(7.0, vm.AWerte.PSchwelle)
        Finally
            For Each s In Stufen
                DModell.Grunddaten.BUSufen.StufenListe.Remove(s.Id.Value)
            Next
        End Try
    End Sub
End Class
