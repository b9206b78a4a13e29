' Each new instance fills the inherited MapObject with KulturPauseItem entries that carry a Gruppe
' number beside ID and name. The private three-argument Add builds these entries.
Namespace Stammdaten
    Public Class KulturPause
        Inherits StammdatenMaster

        Public Class KulturPauseItem
            Inherits StammdatenElement
            ''' <summary>
            ''' Set from the constructor: 0 for IDs 0 and 1, 67 for IDs 2 to 7, and 1 for ID 11.
            ''' </summary>
            Public Property Gruppe As Integer
        End Class

        Sub New()
            Add(0, "keine Kulturpause", 0)
            Add(1, "ein Jahr Kulturpause", 0)
            Add(2, "zwei Jahre Kulturpause", 67)
            Add(3, "drei Jahre Kulturpause", 67)
            Add(4, "vier Jahre Kulturpause", 67)
            Add(5, "fünf Jahre Kulturpause", 67)
            Add(6, "sechs Jahre Kulturpause", 67)
            Add(7, "mehr als sechs Jahre Kulturpause", 67)
            Add(11, "mehr als ein Jahr Kulturpause", 1)
        End Sub

        Private Sub Add(ID As Integer, Bezeichnung As String, Gruppe As Integer)
            MapObject.Add(ID, New KulturPauseItem With {
                .Id = ID,
                .Name = Bezeichnung,
                .Gruppe = Gruppe
            })
        End Sub

    End Class

End Namespace
