' Describes link records between a Kultur and a Verpackung in the KulturVerpackung table, each
' with an Id and a geloescht flag. It sets HauptKlasse and defines no ElementIsCreated, so the
' element only holds the two references.
Imports Datenmodel.Stammdaten
Namespace GrundDaten
    Public Class KulturVerpackungen
        Inherits DatenMaster
        Public Property KulturVerpackungsListe As New ObservableDictionary(Of Guid, KulturVerpackung)
        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            HauptKlasse = True
            Variablenname = "KulturVerpackungsListe"
            MyType = GetType(KulturVerpackung)
            _datenArt = Stuff.KeyFunktionen.UUIDArt.KulturVerpackung
            ' Both reference columns carry "Id" as ObjectParameter and name the UUIDArt of the
            ' referenced type.
            Tabelle = New Datenbank.Tabelle(Me, "KulturVerpackung", "",
                     New Dictionary(Of String, Spalte) From {
                     {"Id", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.KulturVerpackung)},
                     {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
                     {"Kultur", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Kultur, "Id")},
                     {"Verpackung", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Verpackung, "Id")}
                     }, False, Nothing)
        End Sub
        Public Class KulturVerpackung
            Inherits DatenElemetMaster
            Public Sub New(P As DatenMaster)
                parent = P
            End Sub
            ''' <summary>
            ''' Kultur and Verpackung map the two UUID columns of the same names.
            ''' </summary>
            Public Property Kultur As Kulturen.Kultur

            Public Property Verpackung As Verpackungen.Verpackung

        End Class
    End Class
End Namespace
