' Builds a string-keyed lookup of soil types. Each type is tied to a group element taken from the
' passed BodenartGruppe and carries an integer LeichtSchwerNDS value. The group lookup must be
' built first and passed in, because each entry copies the element that GetElement returns for id
' 1, 2, 3 or 10.
Namespace Stammdaten
Public Class Bodenarten
    Inherits StammdatenMasterString
    Public Sub New(ByVal BodenartGruppe As BodenartGruppe)
        Add("l`S", "schwach lehmiger Sand", BodenartGruppe.GetElement(1), 1)
        Add("S", "Sand", BodenartGruppe.GetElement(1), 1)
        Add("L", "Lehm", BodenartGruppe.GetElement(2), 2)
        Add("lS", "lehmiger Sand", BodenartGruppe.GetElement(2), 2)
        Add("sL", "sandiger Lehm", BodenartGruppe.GetElement(2), 2)
        Add("tL", "toniger Lehm", BodenartGruppe.GetElement(2), 2)
        Add("uL", "schluffiger Lehm", BodenartGruppe.GetElement(2), 2)
        ' Group and LeichtSchwerNDS vary independently: lT and T use group element 3 but value 2,
        ' the same value as the group 2 entries.
        Add("lT", "lehmiger Ton", BodenartGruppe.GetElement(3), 2)

        Add("T", "Ton", BodenartGruppe.GetElement(3), 2)
        Add("Mo", "Moor", BodenartGruppe.GetElement(10), 1)
    End Sub
    ''' <summary>
    ''' Adds through the Dictionary, so a repeated Id raises an ArgumentException.
    ''' </summary>
    Friend Overloads Sub Add(ByVal Id As String, ByVal Name As String, ByVal Bodenartgruppe As StammdatenMaster.StammdatenElement, ByVal LSnds As Integer)
        MapObject.Add(Id, New Bodenart With {.Id = Id, .Name = Name, .Bodenartgruppe = Bodenartgruppe, .LeichtSchwerNDS = LSnds})
    End Sub
    Public Class Bodenart
        Inherits StammdatenMasterString.StammdatenElementString
        Public Property Bodenartgruppe As StammdatenMaster.StammdatenElement
        Public Property LeichtSchwerNDS As Integer
    End Class

End Class
End Namespace
