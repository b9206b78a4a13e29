' Builds the fixed catalogue of plant-protection effect categories. The constructor fills the
' inherited id-to-element map through a private Add overload. Each entry is a PSwirkbereich, which
' carries two extra flags besides id and name.
Namespace Stammdaten
    Public Class PSWirkbereiche
        Inherits StammdatenMaster

        Public Sub New()

            ' Ids from 1 upward are distinct powers of two (1, 2, 4 … 16384), so each one sets its
            ' own bit; -1 and 0 lie outside that scheme.
            Add(-1, "[Alle regulären Mittel] ", False, True)
            Add(0, "Sonstiges", False, True)
            Add(1, "Herbizid", False, True)
            Add(2, "Fungizid", False, True)
            Add(4, "Insektizid", False, True)
            Add(8, "Akarizid", False, True)
            Add(16, "Moluskizid", False, True)
            Add(32, "Wachstumsregeler", False, True)
            Add(64, "Rodentizid", False, True)
            Add(128, "Repellent", False, True)
            Add(256, "Pheromon", False, True)
            Add(512, "Leime", False, True)
            Add(1024, "Pflanzenstärkung", True, True)
            Add(2048, "Nützlinge", False, True)
            Add(4096, "Zusatzstoffe", True, True)
            Add(8192, "Bakterizid", False, True)
            Add(16384, "Pflanzenhilfsmittel", True, True)

        End Sub

        ''' <summary>
        ''' Stores a PSwirkbereich instead of a plain StammdatenElement. Dictionary.Add throws on a
        ''' repeated id, so every id passed here must be unique.
        ''' </summary>
        Private Overloads Sub Add(id As Integer, name As String, zusatz As Boolean, Verwenden As Boolean)
            MapObject.Add(id, New PSwirkbereich(id, name, zusatz, Verwenden))
        End Sub
        Public Class PSwirkbereich
            Inherits StammdatenElement
            Public Sub New(id As Integer, name As String, zusatz As Boolean, verwenden As Boolean)
                Me.Id = id
                Me.Name = name
                IstZusatz = zusatz
                Me.Verwenden = verwenden
            End Sub
            Public Property IstZusatz As Boolean
            Public Property Verwenden As Boolean
        End Class
    End Class

End Namespace
