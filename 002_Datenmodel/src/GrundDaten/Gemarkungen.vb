' Holds the Gemarkungen keyed by Guid and maps each to tblGemarkung, where Name is stored in the
' column Gemarkung and Bundesland in BLand. Flurstueck refers to these entries by their Id.
Imports STF = Datenmodel.Stuff.KeyFunktionen

Namespace GrundDaten
    Public Class Gemarkungen : Inherits DatenMaster
        Public Property GemarkungsListe As New ObservableDictionary(Of Guid, Gemarkung)
        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            HauptKlasse = True
            Variablenname = NameOf(GemarkungsListe)
            MyType = GetType(Gemarkung)
            _datenArt = Stuff.KeyFunktionen.UUIDArt.Gemarkung
            ' Id is the key column GemID with UUIDs of kind Gemarkung, and Ausblenden holds the
            ' geloescht flag, as in the owner and parcel tables.
            Tabelle = New Datenbank.Tabelle(Me, "Gemarkung", "tblGemarkung",
                   New Dictionary(Of String, Spalte) From {
            {"Id", New Spalte("GemID", Datenbank.DatenArt.UUID, STF.UUIDArt.Gemarkung, Nothing, False, False)},
            {"geloescht", New Spalte("Ausblenden", Datenbank.DatenArt.BOOL)},
            {"Name", New Spalte("Gemarkung", Datenbank.DatenArt.VARCHAR(50))},
            {"GemarkungsNr", New Spalte("GemarkungsNr", Datenbank.DatenArt.INT)},
            {"Bundesland", New Spalte("BLand", Datenbank.DatenArt.INT)}}, False, Nothing)

        End Sub

        Partial Public Class Gemarkung : Inherits DatenElemetMaster

            Public Sub New(P As DatenMaster)
                parent = P
            End Sub
            Public Property Name As String
            Public Property GemarkungsNr As Integer
            Public Property Bundesland As Integer

        End Class
    End Class
End Namespace
