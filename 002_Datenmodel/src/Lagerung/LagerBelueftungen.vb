' Stores ventilation runs of a storage use, each with a duration and two temperature values, and
' maps them onto the LagerBelueftung table. The constructor gives DatenMaster the element type,
' data kind, list name and columns it needs to load rows into LueftungsListe. Each created element
' is swapped into its storage use's action list before the base creation step finishes.
Imports Datenmodel.GrundDaten
Imports Datenmodel.Stammdaten
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Stuff.KeyFunktionen
Imports Datenmodel.Datenbank

Namespace Lagerung
    Public Class LagerBelueftungen
        Inherits DatenMaster


        ''' <summary>
        ''' Ventilation entries are kept by Guid Id, and the constructor refers to this property by
        ''' the string "LueftungsListe", so the two must stay equal.
        ''' </summary>
        Public Property LueftungsListe As New ObservableDictionary(Of Guid, LagerBelueftung)

        Public Class LagerBelueftung
            Inherits LagerAktionMaster
            ''' <summary>
            ''' The parent collection is kept on each entry, and the action kind is fixed as Luft,
            ''' so a storage use's mixed action list can sort ventilation runs apart from other
            ''' actions.
            ''' </summary>
            Public Sub New(P As DatenMaster)
                parent = P
                AktionsTyp = LagerAktionsTyp.Luft

            End Sub
            ''' <summary>
            ''' Dauer in Sekunden
            ''' </summary>
            ''' 
            Public Property Dauer As Double
            ''' <summary>
            ''' ATemperatur and PTemperatur are plain doubles, so a missing value reads as 0 rather
            ''' than Nothing.
            ''' </summary>
            Public Property ATemperatur As Double
            Public Property PTemperatur As Double

        End Class
        Public Sub New(Datenmodel As Daten)

            MyBase.New(Datenmodel)
            '# Automatisch generierter Code
            Variablenname = "LueftungsListe"
            MyType = GetType(LagerBelueftung)
            _datenArt = Stuff.KeyFunktionen.UUIDArt.LagerBelueftung
            ' Column keys repeat the property names. The LagerNutzung and Mitarbeiter columns
            ' store UUIDs of those objects, and the three DOUBLE_ columns hold Dauer and both
            ' temperatures.
            Tabelle = New Datenbank.Tabelle(Me, "LagerBelueftung", "",
            New Dictionary(Of String, Spalte) From {{"Id", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.LagerBelueftung, Nothing)},
                                        {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
                                        {"LagerNutzung", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.LagerNutzung, "Id")},
                                        {"Mitarbeiter", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Mitarbeiter, "Id")},
                                        {"Dauer", New Spalte("", Datenbank.DatenArt.DOUBLE_)},
                                         {"Datum", New Spalte("", Datenbank.DatenArt.DATETIME)},
                                        {"ATemperatur", New Spalte("", Datenbank.DatenArt.DOUBLE_)},
                                        {"PTemperatur", New Spalte("", Datenbank.DatenArt.DOUBLE_)}
        })
        End Sub
        '################################'
        '#### Hiermit kann die LagerNutzung aktualisiert werden
        Protected Overrides Function ElementIsCreated(O As Object, row As DataRow) As Object
            ' The late-bound lookup compares Ids. For example, when a run with Id X is created
            ' again, the earlier X instance is dropped and the new one is appended. If no X
            ' exists, AO is Nothing and the new run is still added.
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
