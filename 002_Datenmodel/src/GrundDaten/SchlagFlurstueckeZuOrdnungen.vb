' Maps the rows of tblSchlagdefinition into SchlagFlurstueckZuordnung objects, each linking a
' Schlag to a Flurstueck with an area, and keeps them in ZuordnungsListe keyed by Guid. The
' constructor declares the column mapping, with Schlag and Flurstueck as UUID columns that point
' to the Id of those records. ElementIsCreated then also attaches each link to its Schlag's own
' FlurstueckZuordnungen collection, so the link can be reached from this list and from the Schlag.
Namespace GrundDaten
Public Class SchlagFlurstueckeZuOrdnungen
    Inherits DatenMaster
    Property ZuordnungsListe As New ObservableDictionary(Of Guid, SchlagFlurstueckZuordnung)

    Sub New(Datenmodel As Daten)
        MyBase.New(Datenmodel)
        Variablenname = "ZuordnungsListe"
        MyType = GetType(SchlagFlurstueckZuordnung)
        _datenArt = Stuff.KeyFunktionen.UUIDArt.SchlagFlurstück
        Tabelle = New Datenbank.Tabelle(Me, "SchlagFlurstueckZuordnung", "tblSchlagdefinition",
        New Dictionary(Of String, Spalte) From {
            {"Id", New Spalte("SchlagdefinitionsID", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.SchlagFlurstück)},
            {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
            {"Schlag", New Spalte("SchlagNr", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Schlag, "Id")},
            {"Flurstueck", New Spalte("FlurStücksNr", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Flurstück, "Id")},
            {"Flaeche", New Spalte("Fläche", Datenbank.DatenArt.DOUBLE_)}
        })
    End Sub

    ''' <summary>
    ''' If the link has a Schlag, that Schlag's collection is created on first use, and any entry
    ''' with the same Id is removed before the new one is added, so reloading a row replaces the
    ''' entry instead of duplicating it. A link without a Schlag is returned unchanged and is not
    ''' attached anywhere.
    ''' </summary>
    Protected Overrides Function ElementIsCreated(o2 As Object, row As DataRow) As Object
        Dim _zuordnung As SchlagFlurstueckZuordnung = o2
        If _zuordnung.Schlag IsNot Nothing Then
            If _zuordnung.Schlag.FlurstueckZuordnungen Is Nothing Then _zuordnung.Schlag.FlurstueckZuordnungen = New ObjectModel.ObservableCollection(Of SchlagFlurstueckZuordnung)
            Dim alterFlurstueckZuordnung = _zuordnung.Schlag.FlurstueckZuordnungen.FirstOrDefault(Function(e) e.Id = _zuordnung.Id)
            If alterFlurstueckZuordnung IsNot Nothing Then _zuordnung.Schlag.FlurstueckZuordnungen.Remove(alterFlurstueckZuordnung)
            _zuordnung.Schlag.FlurstueckZuordnungen.Add(_zuordnung)
        End If
        Return _zuordnung
    End Function

    Class SchlagFlurstueckZuordnung
        Inherits DatenElemetMaster

        Sub New(P As DatenMaster)
            parent = P
        End Sub

        Property Flurstueck As Flurstuecke.Flurstueck

        Property Schlag As Schlaege.Schlag

        Property Flaeche As Double


    End Class
End Class
End Namespace
