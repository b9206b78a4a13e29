Namespace Stammdaten
    ''' <summary>
    ''' Ids are grouped by range: 1–4 grassland, 101–103 fruit, 201–202 grapes. Each group shares
    ''' one Katalog value.
    ''' </summary>
    Public Class NutzungsTypen
        Inherits StammdatenMaster

        ''' <summary>
        ''' Fills the inherited MapObject once per instance, keyed by id, with the nine named types
        ''' plus the fallback entry.
        ''' </summary>
        Public Sub New()

            Add(1, "Gras", 2)
            Add(2, "Silage", 2)
            Add(3, "Heu", 2)
            Add(4, "Weide", 2)
            Add(101, "Tafelobst", 3)
            Add(102, "Industrieobst", 3)
            Add(103, "Mostobst", 3)
            Add(201, "Keltertrauben", 73)
            Add(202, "Tafeltrauben", 73)
            ' Fallback entry with Katalog 0.
            Add(0, "unbekannt", 0)
        End Sub
        ''' <summary>
        ''' Wraps the three values in a NutzungsTyp and stores it under the same id the element
        ''' carries, so each map key equals its element's Id.
        ''' </summary>
        Private Sub Add(id As Integer, name As String, katalog As Integer)
            MapObject.Add(id, New NutzungsTyp(id, name, katalog))
        End Sub
        Public Class NutzungsTyp
            Inherits StammdatenElement

            ''' <summary>
            ''' Taken as given with no range check; among the entries added here, only the fallback
            ''' has 0.
            ''' </summary>
            Public Property Katalog As Integer

            Public Sub New(id As Integer, name As String, katalog As Integer)
                Me.Id = id
                Me.Name = name
                Me.Katalog = katalog
            End Sub
        End Class

    End Class


End Namespace
