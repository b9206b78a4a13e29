Imports Datenmodel
Imports Datenmodel.GrundDaten
Imports DatenVerwaltung.Boden

''' <summary>
''' Content-class thresholds per soil group: resetting puts the stored values back on show.
''' </summary>
Public Class BuStufenTests
    Inherits DeutscheKultur

    ''' <summary>
    ''' Stores the four classes A to D of a group, each with the P threshold 7.
    ''' </summary>
    Private Function StufenAnlegen(DModell As Daten, Gruppe As Stammdaten.StammdatenMaster.StammdatenElement) As List(Of BUStufenDaten.BUStufe)
        If DModell.Grunddaten.BUSufen Is Nothing Then DModell.Grunddaten.BUSufen = New BUStufenDaten(DModell)
        Dim Stufen = {"A", "B", "C", "D"}.Select(Function(s) New BUStufenDaten.BUStufe(DModell.Grunddaten.BUSufen) With {
                                                      .Id = Guid.NewGuid, .Stufe = s, .PSchwelle = 7, .BodenartGruppe = Gruppe}).ToList
        For Each s In Stufen
            DModell.Grunddaten.BUSufen.StufenListe.Add(s.Id.Value, s)
        Next
        Return Stufen
    End Function

    ''' <summary>
    ''' A group's classes edited in the dialog but not saved are dropped by the reset, so confirming
    ''' afterwards cannot write the old edit over the stored values.
    ''' </summary>
    <Fact>
    Public Sub ZuruecksetzenVerwirftUngespeicherteAenderung()
        Dim DModell = Daten.createInstance(False)
        Dim Gruppe = DModell.Stammdaten.BodenartGruppe.GetElement(2)
        Dim Stufen = StufenAnlegen(DModell, Gruppe)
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

    ''' <summary>
    ''' Switching to a group without stored classes (Moor) and back keeps the edits of both groups
    ''' in the dialog, so confirming saves them and no second set for Moor is made.
    ''' </summary>
    <Fact>
    Public Sub GruppeOhneStufenBehaeltAenderungen()
        Dim DModell = Daten.createInstance(False)
        Dim Gruppe = DModell.Stammdaten.BodenartGruppe.GetElement(2)
        Dim Moor = DModell.Stammdaten.BodenartGruppe.GetElement(10)
        Dim Stufen = StufenAnlegen(DModell, Gruppe)
        Try
            Dim vm As New vmBuStufen
            vm.AWerte.PSchwelle = 99
            vm.AktuelleBodenart = Moor
            vm.AWerte.PSchwelle = 3
            vm.AktuelleBodenart = Gruppe
            Assert.Equal(99.0, vm.AWerte.PSchwelle)
            vm.AktuelleBodenart = Moor
            Assert.Equal(3.0, vm.AWerte.PSchwelle)
        Finally
            For Each s In Stufen
                DModell.Grunddaten.BUSufen.StufenListe.Remove(s.Id.Value)
            Next
        End Try
    End Sub
End Class
