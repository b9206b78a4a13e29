' Defines the store for numbers attached to a Betrieb. The constructor registers the element type,
' the list name and the BetriebsNummer table, and ElementIsCreated links each created element into
' its Betrieb's Betriebsnummern dictionary keyed by Id.
Namespace GrundDaten
    Public Class BetriebsNummern
        Inherits DatenMaster

        Public Property BetriebsNummernListe As New ObservableDictionary(Of Guid, BetriebsNummer)
        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            Variablenname = "BetriebsNummernListe"
            MyType = GetType(BetriebsNummer)
            _datenArt = Stuff.KeyFunktionen.UUIDArt.BetriebsNummer
            ' Betrieb carries "Id" as ObjectParameter; ZugeordneteNummer is stored as INT yet
            ' tagged with UUIDArt.Stammdaten, so it also needs the Spalte overload that takes a
            ' UUIDArt.
            Tabelle = New Datenbank.Tabelle(Me, "BetriebsNummer", "",
                      New Dictionary(Of String, Spalte) From {
                      {"Id", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.BetriebsNummer)},
                      {"Nummer", New Spalte("", Datenbank.DatenArt.VARCHAR(50))},
                      {"Betrieb", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Betrieb, "Id")},
                      {"ZugeordneteNummer", New Spalte("", Datenbank.DatenArt.INT, Stuff.KeyFunktionen.UUIDArt.Stammdaten)}
                      }, False, Nothing)
        End Sub
        Protected Overrides Function ElementIsCreated(o2 As Object, row As DataRow) As Object
            Dim le As BetriebsNummer = o2
            ' An element whose Betrieb is not set is not linked, and Nothing is returned instead
            ' of it.
            If le.Betrieb Is Nothing Then Return Nothing
            ' Removing any entry with the same Id first leaves exactly one entry per Id when an
            ' element is created again.
            If le.Betrieb.Betriebsnummern.ContainsKey(le.Id) Then le.Betrieb.Betriebsnummern.Remove(le.Id)
            le.Betrieb.Betriebsnummern(le.Id) = le
            le.Betrieb.OnBetriebsnummern()
            Return le
        End Function
        Public Class BetriebsNummer
            Inherits DatenElemetMaster
            Public Sub New(P As DatenMaster)
                parent = P
            End Sub
            Public Property Nummer As String
            Public Property Betrieb As Betriebe.Betrieb
            Public Property ZugeordneteNummer As Stammdaten.ZugeordneteNummern.ZugeordneteNummer

        End Class

    End Class
End Namespace
