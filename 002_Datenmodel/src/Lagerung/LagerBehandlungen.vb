' Stores treatments of a storage use, each with a reason, an agent and an amount, and maps them
' onto the LagerBehandlung table. The constructor passes the element type, data kind, list name
' and column layout to the inherited DatenMaster logic. When an element is created from a row, the
' override first puts it into its storage use's action list and then runs the base method.
Imports Datenmodel.GrundDaten
Imports Datenmodel.Stammdaten
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Stuff.KeyFunktionen
Imports Datenmodel.Datenbank

Namespace Lagerung
    Public Class LagerBehandlungen
        Inherits DatenMaster


        ''' <summary>
        ''' Treatments are kept by their Guid Id, and the constructor names this property through
        ''' Variablenname, so a rename must change both.
        ''' </summary>
        Public Property BehandlungsListe As New ObservableDictionary(Of Guid, LagerBehandlung)

        Public Class LagerBehandlung
            Inherits LagerAktionMaster

            ''' <summary>
            ''' Links the treatment to the collection that built it and marks it as a treatment, so
            ''' mixed action lists can tell the kinds apart.
            ''' </summary>
            Sub New(P As DatenMaster)
                parent = P
                AktionsTyp = LagerAktionsTyp.Behandlung

            End Sub

            Public Property Grund As String
            Public Property Mittel As PsMittel
            Public Property Menge As Double
        End Class

        Public Sub New(Datenmodel As Daten)

            MyBase.New(Datenmodel)
            '# Automatisch generierter Code
            Variablenname = "BehandlungsListe"
            MyType = GetType(LagerBehandlung)
            _datenArt = Stuff.KeyFunktionen.UUIDArt.LagerBehandlung
            ' Column keys match the property names of LagerBehandlung and LagerAktionMaster.
            ' LagerNutzung, Mitarbeiter and Mittel hold the UUIDs of the referenced objects, while
            ' Grund is limited to 50 characters.
            Tabelle = New Datenbank.Tabelle(Me, "LagerBehandlung", "",
            New Dictionary(Of String, Spalte) From {{"Id", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.LagerReinigung, Nothing)},
                                        {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
                                        {"LagerNutzung", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.LagerNutzung, "Id")},
                                        {"Mitarbeiter", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Mitarbeiter, "Id")},
                                        {"Datum", New Spalte("", Datenbank.DatenArt.DATETIME)},
                                        {"Mittel", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Pflanzenschutzmittel, "Id")},
                                        {"Menge", New Spalte("", Datenbank.DatenArt.DOUBLE_)},
                                        {"Grund", New Spalte("", Datenbank.DatenArt.VARCHAR(50))}
        })
        End Sub
        '################################'
        '#### Hiermit kann die LagerNutzung aktualisiert werden
        Protected Overrides Function ElementIsCreated(O As Object, row As DataRow) As Object
            ' O is Object, so the calls are late-bound. If an entry with the same Id is already in
            ' the list, it is removed and O is added, which leaves exactly one current object for
            ' that Id.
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
