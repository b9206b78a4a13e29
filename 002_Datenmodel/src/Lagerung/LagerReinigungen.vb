' Stores cleanings of a storage use, each with a cleaning method taken from the master data, and
' maps them onto the LagerReinigung table. The constructor registers the element type, data kind,
' list name and columns with DatenMaster. When an element is created, the override replaces any
' earlier instance with the same Id in its storage use's action list before the base method runs.
Imports Datenmodel.GrundDaten
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stammdaten.StammdatenMaster
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Stuff.KeyFunktionen
Imports Datenmodel.Datenbank

Namespace Lagerung
    Public Class LagerReinigungen
        Inherits DatenMaster


        ''' <summary>
        ''' Cleanings are kept by Guid Id, and Variablenname names this property, so renaming it
        ''' needs the same change there.
        ''' </summary>
        Public Property ReinigungsListe As New ObservableDictionary(Of Guid, LagerReinigung)

        Public Class LagerReinigung
            Inherits LagerAktionMaster


            ''' <summary>
            ''' The parent collection is stored on each cleaning, and the kind is set to Reinigung
            ''' so mixed action lists can identify it.
            ''' </summary>
            Public Sub New(P As DatenMaster)
                parent = P
                AktionsTyp = LagerAktionsTyp.Reinigung

            End Sub
            Public Property Reinigungsverfahren As StammdatenElement
        End Class
        Public Sub New(Datenmodel As Daten)

            MyBase.New(Datenmodel)
            '# Automatisch generierter Code
            Variablenname = "ReinigungsListe"
            MyType = GetType(LagerReinigung)
            _datenArt = Stuff.KeyFunktionen.UUIDArt.LagerReinigung
            ' Unlike the other references, Reinigungsverfahren is stored as an INT column of the
            ' Stammdaten kind, not as a UUID column.
            Tabelle = New Datenbank.Tabelle(Me, "LagerReinigung", "",
            New Dictionary(Of String, Spalte) From {{"Id", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.LagerReinigung, Nothing)},
                                        {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
                                        {"LagerNutzung", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.LagerNutzung, "Id")},
                                        {"Mitarbeiter", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Mitarbeiter, "Id")},
                                        {"Datum", New Spalte("", Datenbank.DatenArt.DATETIME)},
                                        {"Reinigungsverfahren", New Spalte("", Datenbank.DatenArt.INT, Stuff.KeyFunktionen.UUIDArt.Stammdaten, Nothing)}
        })
        End Sub
        '################################'
        '#### Hiermit kann die LagerNutzung aktualisiert werden
        Protected Overrides Function ElementIsCreated(O As Object, row As DataRow) As Object
            ' If a cleaning with the same Id is already listed, the old one is removed and the new
            ' one is appended. If none is listed, AO is Nothing and only the Add changes the list.
            If O.LagerNutzung IsNot Nothing Then
                Dim LN As LagerNutzungen.LagerNutzung = O.Lagernutzung
                '## Finden der alten Aktion 
                Dim AO As LagerAktionMaster = LN.LagerAktionsListe.FirstOrDefault(Function(A) A.Id = O.id)
                '## Entfernder der alten Aktion
                LN.LagerAktionsListe.Remove(AO)
                '## Hinzufügen der geänderten Aktion
                O.LagerNutzung.LagerAktionsListe.Add(O)
            End If

            Return MyBase.ElementIsCreated(O, row)
        End Function
    End Class

End Namespace
