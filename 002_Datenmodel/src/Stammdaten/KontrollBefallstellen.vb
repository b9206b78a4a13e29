' Builds a fixed catalogue of named entries keyed by id, each with a numeric Gruppe. The
' constructor registers every entry through Add into the inherited MapObject, with id 0 as an
' unnamed entry in group 0.
Namespace Stammdaten
    Public Class KontrollBefallstellen
        Inherits StammdatenMaster

        Public Sub New()
            Add(0, "", 0)
            ' Gruppe is 30 for ids 10 to 16 and 31 for ids 21 to 25. These equal the ids of the
            ' '%' and 'Stück' units in Einheiten.
            Add(10, "Blütenbüschel", 30)
            Add(11, "Triebspitzen", 30)
            Add(12, "Früchte", 30)
            Add(13, "Befallsstellen", 30)
            Add(14, "Bäume / Pflanzen", 30)
            Add(15, "Langtrieb", 30)
            Add(16, "Langtrieb + Früchte", 30)
            Add(21, "Klopfprobe 100 Ast", 31)
            Add(22, "Falle", 31)
            Add(23, "pro Blatt", 31)
            Add(24, "Astprobe pro m Fruchtholz", 31)
            Add(25, "pro Baum", 31)

        End Sub

        Private Sub Add(id As Integer, name As String, gruppe As Integer)
            ' Keyed by the same id that is stored in the element.
            MapObject.Add(id, New KontrollBefallstelle(id, name, gruppe))
        End Sub

        Public Class KontrollBefallstelle
            Inherits StammdatenElement

            Public Property Gruppe As Integer

            Public Sub New(id As Integer, name As String, gruppe As Integer)
                Me.Id = id
                Me.Name = name
                Me.Gruppe = gruppe
            End Sub
        End Class
    End Class

End Namespace
