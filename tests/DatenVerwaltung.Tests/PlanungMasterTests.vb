Imports System.Reflection
Imports Datenmodel.GrundDaten
Imports DatenVerwaltung.Planung

''' <summary>
''' Field filter of the planning views: crop choice and the show-all switch.
''' </summary>
Public Class PlanungMasterTests
    Inherits DeutscheKultur

    ''' <summary>
    ''' With no crop chosen yet, show-all lists every field, as the "all crops" entry does.
    ''' </summary>
    <Fact>
    Public Sub AlleZeigenOhneKulturZeigtJedenSchlag()
        ' The filter is a private class of the view, whose list view Mono cannot build.
        Dim Filter = Activator.CreateInstance(GetType(PlanungMaster).GetNestedType("SchlagFilter", BindingFlags.NonPublic))
        Filter.GetType.GetField("AlleZeigen").SetValue(Filter, True)
        Dim Feld As New VmSchlag With {.Schlag = New Schlaege.Schlag(Nothing) With {.Name = "Breite"}}
        Assert.True(CBool(Filter.GetType.GetMethod("Filter").Invoke(Filter, {Feld})))
    End Sub
End Class
