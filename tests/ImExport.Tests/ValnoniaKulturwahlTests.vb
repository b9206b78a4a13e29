Imports ImExport.Valnonia
Imports Datenmodel.Stammdaten.BolpapKulturen

''' <summary>
''' The crop choice of the lab order: picking a Bereich narrows the crop view to that Bereich's
''' entries. The view is a WPF ListCollectionView, so the test reads the view model's filter.
''' </summary>
Public Class ValnoniaKulturwahlTests
    Inherits DatenbankTest

    Public Sub New(fixture As DatenbankFixture)
        MyBase.New(fixture)
    End Sub

    <Fact>
    Public Sub Bereich_filtert_die_Kulturen_dieses_Bereichs()
        Dim k = f.Daten.Stammdaten.ValnoniaKultur.GetList.Cast(Of ValnoniaKultur).First(Function(x) x.Gruppe <> x.OberGruppe)
        Dim vm As New VmValnoniaKultur(Nothing)
        vm.Inital(Nothing)
        vm.Bereich = k.OberGruppe
        Dim filter = CType(GetType(VmValnoniaKultur).GetField("BFilter", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(vm), VmValnoniaKultur.ValnoniaKFilter)
        Assert.True(filter.Filter(k))
    End Sub
End Class
