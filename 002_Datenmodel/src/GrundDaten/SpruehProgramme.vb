' Holds spray programs in ProgrammListe, keyed by Guid, each with a water amount, speed, pressure
' and the Guid of its machine. Id and MaschinenID are declared with empty column names, so for old
' Access tables ElementIsCreated fills them itself from the PrgID and MaschinenID columns.
Namespace GrundDaten
Public Class SpruehProgramme
    Inherits DatenMaster
    Property ProgrammListe As New ObservableDictionary(Of Guid, SpruehProgramm)

    Sub New(Datenmodel As Daten)
        MyBase.New(Datenmodel)
        Variablenname = "ProgrammListe"
        MyType = GetType(SpruehProgramm)
        _datenArt = Stuff.KeyFunktionen.UUIDArt.SpritzProgramm
        Tabelle = New Datenbank.Tabelle(Me, "SpruehProgramm", "tblSprühprogramm",
        New Dictionary(Of String, Spalte) From {
            {"Id", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.CeresId)},
            {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
            {"Name", New Spalte("ProgrammName", Datenbank.DatenArt.VARCHAR(100))},
            {"Druck", New Spalte("Druck", Datenbank.DatenArt.DOUBLE_)},
            {"Geschwindigkeit", New Spalte("Geschwindigkeit", Datenbank.DatenArt.DOUBLE_)},
                {"MaschinenID", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.CeresId)},
            {"Wassermenge", New Spalte("Wassermenge", Datenbank.DatenArt.INT)}
        })
    End Sub

    Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
        ' Guid.Parse throws if either column holds text that is not a GUID, so every old row needs
        ' valid values in both columns; for other tables the object is returned as it was created.
        If Tabelle.AccessAlt Then
            o.Id = Guid.Parse(getDBItem(row, "PrgID"))
            o.MaschinenID = Guid.Parse(getDBItem(row, "MaschinenID"))
        End If
        Return o
    End Function

    Class SpruehProgramm
        Inherits DatenElemetMaster

        Sub New(P As DatenMaster)
            parent = P
        End Sub

        Property Name As String
        Property Wassermenge As Integer

        Property Geschwindigkeit As Double
        Property Druck As Double

        Property MaschinenID As Guid
    End Class
End Class
End Namespace
