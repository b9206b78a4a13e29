' Defines document categories and document types, where each type holds a reference to its
' category element. DokumentTypen takes an already built DokumentKategorie and looks up categories
' 1, 2, 3, 4 and 9 while filling itself. The categories must therefore exist before any type is
' created.
Namespace Stammdaten
Public Class DokumentKategorie
    Inherits StammdatenMaster
    ' Hier noch keine Zeiordnung untergebracht, da die Dokumente noch nicht als Stammdaten in NKP stehen
    ' Und als Verknüpfung der Kategorien auch nicht in NKP stehen dürfen
    Public Sub New()
        MyBase.Add(0, "")
        MyBase.Add(1, "BW-Online Düngebedarf")
        MyBase.Add(2, "BW-Online Bilanz")
        MyBase.Add(3, "Valnonia")
        MyBase.Add(4, "Symedex")
        MyBase.Add(9, "ISOXML")
    End Sub

End Class
Public Class DokumentTypen
    Inherits StammdatenMaster
    Public Sub New(ByVal Kategorie As DokumentKategorie)
        ' The tens digit of each type id matches its category id. For example, 33 divided by 10
        ' gives 3, the Valnonia category, and 91 gives 9, ISOXML.
        Add(11, "N-Bedarf", Kategorie.GetElement(1))
        Add(12, "Pk-Bedarf", Kategorie.GetElement(1))
        Add(21, "Düngebilanz", Kategorie.GetElement(2))
        Add(22, "Stoffstrombilanz", Kategorie.GetElement(2))
        Add(31, "N-min", Kategorie.GetElement(3))
        Add(32, "N-min mit Bedarf", Kategorie.GetElement(3))
        Add(33, "Nährstoffuntersuchung", Kategorie.GetElement(3))
        Add(34, "Nmin + Nährstoffe", Kategorie.GetElement(3))
        Add(39, "Rückstandsanalyse", Kategorie.GetElement(3))
        Add(41, "Pflanzmeldung", Kategorie.GetElement(4))
        Add(91, "TaskData", Kategorie.GetElement(9))
    End Sub
    ''' <summary>
    ''' This Add is Public, so code outside this class can add further types; the Kategorie is
    ''' stored as given.
    ''' </summary>
    Public Overloads Sub Add(ByVal Id As Integer, ByVal Name As String, ByVal Kategorie As StammdatenMaster.StammdatenElement)
        MapObject.Add(Id, New DokumentTyp With {.Id = Id, .Name = Name, .Kategorie = Kategorie})
    End Sub
    Public Class DokumentTyp
        Inherits StammdatenMaster.StammdatenElement
        Public Property Kategorie As StammdatenMaster.StammdatenElement

    End Class
End Class


End Namespace
