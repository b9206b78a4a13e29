' Defines the pest-inspection data set, whose elements are storage actions of kind Schädling. The
' constructor sets the element type, the UUID kind and a table that links each record to a storage
' usage and an employee. When a record is created from a row, the override files it into the
' LagerAktionsListe of its LagerNutzung, so that each usage shows its pest checks alongside its
' other actions.
Imports Datenmodel.Stuff.KeyFunktionen

Namespace Lagerung
    Public Class LagerSchaedlinge
        Inherits DatenMaster
        Public Property SchaedlingsListe As New ObservableDictionary(Of Guid, LagerAktionMaster)

        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            Variablenname = NameOf(SchaedlingsListe)
            MyType = GetType(LagerSchaedling)
            _datenArt = UUIDArt.LagerSchaedling
            Tabelle = New Datenbank.Tabelle(Me, "LagerSchaedling", "", New Dictionary(Of String, Spalte) From {
                {"Id", New Spalte("", Datenbank.DatenArt.UUID, UUIDArt.LagerSchaedling, Nothing)},
                {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
                {"LagerNutzung", New Spalte("", Datenbank.DatenArt.UUID, UUIDArt.LagerNutzung, "Id")},
                {"Mitarbeiter", New Spalte("", Datenbank.DatenArt.UUID, UUIDArt.Mitarbeiter, "Id")},
                {"Datum", New Spalte("", Datenbank.DatenArt.DATETIME)},
                {"Befall", New Spalte("", Datenbank.DatenArt.BOOL)},
                {"Massnahme", New Spalte("", Datenbank.DatenArt.VARCHAR(50))}
            }, False)
        End Sub

        Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
            ' o is Object, so LagerNutzung and Id are resolved by late binding at run time.
            ' Lagernutzung and LagerNutzung name the same member because VB is case-insensitive.
            If o.LagerNutzung IsNot Nothing Then
                Dim lagerNutzung = DirectCast(o.Lagernutzung, LagerNutzungen.LagerNutzung)
                ' When the list holds no entry with this Id, FirstOrDefault gives Nothing, Remove
                ' then returns False, and the list is unchanged.
                Dim alteLagerAktion = lagerNutzung.LagerAktionsListe.FirstOrDefault(Function(A) A.Id = o.id)
                lagerNutzung.LagerAktionsListe.Remove(alteLagerAktion)
                ' Removing before adding keeps a single entry per Id when the same row is created
                ' again.
                o.LagerNutzung.LagerAktionsListe.Add(o)
            End If
            ' The base call runs last, after the action has been attached to its usage.
            Return MyBase.ElementIsCreated(o, row)
        End Function

        Public Class LagerSchaedling
            Inherits LagerAktionMaster
            Public Sub New(P As DatenMaster)
                parent = P
                ' The kind is fixed in the constructor, so code reading LagerAktionsListe can tell
                ' pest checks from other actions.
                AktionsTyp = LagerAktionsTyp.Schädling
            End Sub
            Public Property Befall As Boolean

            Public Property Massnahme As String
        End Class
    End Class
End Namespace
