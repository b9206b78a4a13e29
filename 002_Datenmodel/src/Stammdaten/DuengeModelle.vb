' Maps integer ids to fertilisation models, each with a short name, a long name and an Aktiv flag.
' The ids are not contiguous: -1 and 0 come first, then 6 to 9, then 107 and 108.
Namespace Stammdaten
Public Class DuengeModelle
    Inherits StammdatenMaster
    Public Sub New()
        Add(-1, "Beim Rechnen festlegen", True, "Beim Rechnen festlegen")
        ' Hand and BW carry an empty long name.
        Add(0, "Hand", True, "")
        Add(6, "HE", True, "Hessen")
        Add(7, "RLP", True, "Rheinland-Pfalz")
        ' BW and Valnonia are the only entries with Aktiv False.
        Add(8, "BW", False, "")
        Add(9, "BY", True, "Bayern")
        Add(108, "BWonline", True, "Baden-Württemberg")
        Add(107, "Valnonia", False, "Valnonia")

    End Sub
    ''' <summary>
    ''' Private, so only code inside DuengeModelle can add models, and here only the constructor
    ''' does.
    ''' </summary>
    Private Sub Add(ByVal ID As Integer, ByVal Name As String, ByVal Aktiv As Boolean, ByVal langName As String)
        MapObject.Add(ID, New DuengeModell(ID, Name, Aktiv, langName))
    End Sub
    Public Class DuengeModell
        Inherits StammdatenMaster.StammdatenElement
        Public Property Aktiv As Boolean
        Public Property NameLang As String
        Public Sub New(ByVal id As Integer, ByVal name As String, ByVal aktiv As Boolean, ByVal namelang As String)
            Me.Id = id
            Me.Name = name
            Me.Aktiv = aktiv
            Me.NameLang = namelang
        End Sub
    End Class
End Class
End Namespace
