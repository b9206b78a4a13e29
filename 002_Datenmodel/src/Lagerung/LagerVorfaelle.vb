' Defines the storage-incident data set, whose elements are storage actions of kind Vorfall that
' record what happened and its effect. The constructor sets the element type, the UUID kind and a
' table that links each incident to a storage usage and an employee. When an incident is created
' from a row, the override places it in the LagerAktionsListe of its LagerNutzung. It first
' replaces any entry with the same Id, so the usage lists each incident only once.
Imports Datenmodel.Stuff.KeyFunktionen

Namespace Lagerung
    Public Class LagerVorfaelle
        Inherits DatenMaster
        Public Overloads Property VorfallListe As New ObservableDictionary(Of Guid, LagerVorfall)
        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            Variablenname = NameOf(VorfallListe)
            MyType = GetType(LagerVorfall)
            _datenArt = UUIDArt.LagerVorfall
            Tabelle = New Datenbank.Tabelle(Me, "LagerVorfall", "", New Dictionary(Of String, Spalte) From {
                {"Id", New Spalte("", Datenbank.DatenArt.UUID, UUIDArt.LagerVorfall, Nothing)},
                {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
                {"LagerNutzung", New Spalte("", Datenbank.DatenArt.UUID, UUIDArt.LagerNutzung, "Id")},
                {"Mitarbeiter", New Spalte("", Datenbank.DatenArt.UUID, UUIDArt.Mitarbeiter, "Id")},
                {"Datum", New Spalte("", Datenbank.DatenArt.DATETIME)},
                {"Vorfall", New Spalte("", Datenbank.DatenArt.VARCHAR(50))},
                {"Auswirkung", New Spalte("", Datenbank.DatenArt.VARCHAR(50))}
            }, False)
        End Sub

        Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
            ' The member lookups on o are late-bound. An incident without a usage is passed on to
            ' the base class without being attached.
            If o.LagerNutzung IsNot Nothing Then
                Dim lagerNutzung = DirectCast(o.Lagernutzung, LagerNutzungen.LagerNutzung)
                ' The match is by Id, not by reference, so a newly built object for an existing
                ' row replaces the old one.
                Dim alteLagerAktion = lagerNutzung.LagerAktionsListe.FirstOrDefault(Function(A) A.Id = o.id)
                ' Remove(Nothing) returns False when nothing matched, so a first-time creation
                ' simply adds.
                lagerNutzung.LagerAktionsListe.Remove(alteLagerAktion)
                o.LagerNutzung.LagerAktionsListe.Add(o)
            End If
            ' The base result is returned unchanged, so this override adds only the list
            ' bookkeeping.
            Return MyBase.ElementIsCreated(o, row)
        End Function

        Public Class LagerVorfall
            Inherits LagerAktionMaster
            Public Sub New(P As DatenMaster)
                parent = P
                ' The kind is set here, since only the subclass knows it is an incident.
                AktionsTyp = LagerAktionsTyp.Vorfall
            End Sub

            Public Property Vorfall As String

            Public Property Auswirkung As String
        End Class
    End Class

End Namespace
