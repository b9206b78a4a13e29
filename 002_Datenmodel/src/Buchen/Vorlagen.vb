Imports Datenmodel.Stuff
Namespace Buchen
    Public Class Vorlagen
        Inherits DatenMaster

        ''' <summary>
        ''' Dictionary of templates keyed by Guid; the constructor also assigns this same instance
        ''' to MapObject.
        ''' </summary>
        Public Property VorlagenListe As New ObservableDictionary(Of Guid, Vorlage)
        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            ' The string equals this class's VorlagenListe property name.
            Variablenname = "VorlagenListe"
            ' Property initializers run right after MyBase.New, so VorlagenListe already exists
            ' here and MapObject refers to that same instance.
            MapObject = VorlagenListe
            ' Vorlage is the element type kept in VorlagenListe.
            MyType = GetType(Vorlage)
            _datenArt = KeyFunktionen.UUIDArt.Vorlage
            ' Maps names to columns of the "Vorlage" table; the keys Name, Jahr, Kultur and
            ' Betrieb match Vorlage's properties, and Kultur and Betrieb are stored as UUID
            ' columns.
            Tabelle = New Datenbank.Tabelle(Me, "Vorlage", "tblZuVorlage",
                                    New Dictionary(Of String, Spalte) From {
                                    {"Id", New Spalte("VorID", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Vorlage)},
                                    {"Name", New Spalte("Name", Datenbank.DatenArt.VARCHAR(50))},
                                    {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
                                    {"Jahr", New Spalte("Jahr", Datenbank.DatenArt.INT)},
                                    {"Kultur", New Spalte("Kultur", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.KulturGruppe, "Id")},
                                    {"Betrieb", New Spalte("Betrieb", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Betrieb, "Id")}
                                   })

        End Sub
        Public Class Vorlage
            Inherits DatenElemetMaster
            ''' <summary>
            ''' Keeps the owning DatenMaster in parent, so each template refers back to the
            ''' collection that created it.
            ''' </summary>
            Public Sub New(P As DatenMaster)
                parent = P
            End Sub
            Public Property Name As String
            Public Property Jahr As Integer
            ''' <summary>
            ''' Holds the object itself, while the table keeps only its UUID in the Kultur column.
            ''' </summary>
            Public Property Kultur As Datenmodel.GrundDaten.KulturGruppen.KulturGruppe
            ''' <summary>
            ''' Likewise an object reference, stored as a UUID in the Betrieb column.
            ''' </summary>
            Public Property Betrieb As Datenmodel.GrundDaten.Betriebe.Betrieb
            ''' <summary>
            ''' Not a table column; filled by VorlagenDetails.ElementIsCreated when detail rows
            ''' load.
            ''' </summary>
            Public Property DetailListe As New List(Of VorlagenDetails.VorlagenDetail)
        End Class

    End Class
End Namespace
