' Describes records pairing an ISO machine with a machine combination in the MaschinenISOsolo
' table. Unlike KulturVerpackungen it leaves HauptKlasse unset, and it overrides no
' ElementIsCreated.
Imports Datenmodel.Stammdaten
Namespace GrundDaten
    Public Class MaschinenISOsolo
        Inherits DatenMaster
        Public Property IsoSoloMaschinenListe As New ObservableDictionary(Of Guid, MaschineISOsolo)
        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            Variablenname = "IsoSoloMaschinenListe"
            MyType = GetType(MaschineISOsolo)
            _datenArt = Stuff.KeyFunktionen.UUIDArt.MaschineISOsolo
            ' ISOMaschine references UUIDArt.MaschineISOxml and MaschinenKombiation references
            ' UUIDArt.MaschinenKombi, both with "Id" as ObjectParameter.
            Tabelle = New Datenbank.Tabelle(Me, "MaschinenISOsolo", "",
                      New Dictionary(Of String, Spalte) From {
                      {"Id", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.MaschineISOsolo)},
                      {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
                      {"ISOMaschine", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.MaschineISOxml, "Id")},
                      {"MaschinenKombiation", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.MaschinenKombi, "Id")}
                      }, False, Nothing)
        End Sub
        Public Class MaschineISOsolo
            Inherits DatenElemetMaster
            Public Sub New(P As DatenMaster)
                parent = P
            End Sub
            Public Property ISOMaschine As MaschinenISOxml.MaschineISOxml

            ''' <summary>
            ''' The property is spelled exactly like the column key MaschinenKombiation.
            ''' </summary>
            Public Property MaschinenKombiation As MaschinenKombinationen.MaschinenKombi

        End Class
    End Class
End Namespace
