' Stores inspections of a storage use, which record optional temperature, humidity, CO2 and O2
' readings and a note, and maps them onto the LagerKontrolle table. The constructor registers the
' type, data kind, list name and column set with DatenMaster, which fills TemperaturListe. When an
' inspection is created from a row, the override replaces any older instance with the same Id in
' its storage use's action list, then runs the base method.
Imports Datenmodel.GrundDaten
Imports Datenmodel.Stammdaten
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Stuff.KeyFunktionen
Imports Datenmodel.Datenbank

Namespace Lagerung
    Public Class LagerKontrollen
        Inherits DatenMaster

        ''' <summary>
        ''' Despite its name, this list holds whole inspections keyed by Guid, and the constructor
        ''' refers to it through Variablenname.
        ''' </summary>
        Public Property TemperaturListe As New ObservableDictionary(Of Guid, LagerKontrolle)

        Public Class LagerKontrolle
            Inherits LagerAktionMaster


            ''' <summary>
            ''' Sets the parent collection and fixes the kind as Kontrolle, so action lists that
            ''' hold several kinds can tell inspections apart.
            ''' </summary>
            Public Sub New(P As DatenMaster)
                parent = P
                AktionsTyp = LagerAktionsTyp.Kontrolle

            End Sub

            Public Property Bemerkung As String
            ''' <summary>
            ''' The readings are nullable, so an inspection can leave any of them out: an unmeasured
            ''' O2 value stays Nothing instead of becoming 0.
            ''' </summary>
            Public Property Temperatur As Double?
            Public Property Feuchte As Double?
            Public Property CO2Gehalt As Double?
            Public Property O2Gehalt As Double?

        End Class
        Public Sub New(Datenmodel As Daten)

            MyBase.New(Datenmodel)
            '# Automatisch generierter Code
            Variablenname = "TemperaturListe"
            MyType = GetType(LagerKontrolle)
            _datenArt = Stuff.KeyFunktionen.UUIDArt.LagerTemperatur
            ' Column keys match the property names. The four readings use DOUBLE_ columns to back
            ' the nullable properties, and the note is limited to 50 characters.
            Tabelle = New Datenbank.Tabelle(Me, "LagerKontrolle", "",
            New Dictionary(Of String, Spalte) From {{"Id", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Einlagerung, Nothing)},
                                        {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
                                        {"LagerNutzung", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.LagerNutzung, "Id")},
                                        {"Mitarbeiter", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Mitarbeiter, "Id")},
                                        {"Datum", New Spalte("", Datenbank.DatenArt.DATETIME)},
                                        {"Temperatur", New Spalte("", Datenbank.DatenArt.DOUBLE_)},
                                        {"Feuchte", New Spalte("", Datenbank.DatenArt.DOUBLE_)},
                                        {"CO2Gehalt", New Spalte("", Datenbank.DatenArt.DOUBLE_)},
                                        {"O2Gehalt", New Spalte("", Datenbank.DatenArt.DOUBLE_)},
                                        {"Bemerkung", New Spalte("", Datenbank.DatenArt.VARCHAR(50))}
        })
        End Sub
        '################################'
        '#### Hiermit kann die LagerNutzung aktualisiert werden
        Protected Overrides Function ElementIsCreated(O As Object, row As DataRow) As Object
            ' O is late-bound, so LagerNutzung and id are resolved at run time. Removing the older
            ' entry before the Add keeps a single inspection per Id in the storage use's list,
            ' even when the same row is loaded twice.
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
