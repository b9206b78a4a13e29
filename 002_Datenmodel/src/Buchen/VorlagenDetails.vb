' Stores the detail lines of templates and attaches each loaded detail to its template.
' VorlagenDetails maps the "VorlagenDetail" table, which also names tblZuVorlageDetail and
' per-column names such as VorDetID or PrgID. It links each detail to a Vorlage, a Schlag and a
' Satz by Id, and hands its list to MapObject. After a row becomes an element, ElementIsCreated
' finds the template in Datenmodel.Buchungen.Vorlagen and keeps its DetailListe free of duplicate
' Ids.
Imports Datenmodel.Stuff
Namespace Buchen
    Public Class VorlagenDetails
        Inherits DatenMaster
        Public Property VorlagenDetailListe As New ObservableDictionary(Of Guid, VorlagenDetail)
        Public Vorlagen As Vorlagen
        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            Variablenname = "VorlagenDetailListe"
            MyType = GetType(VorlagenDetail)
            MapObject = VorlagenDetailListe
            _datenArt = KeyFunktionen.UUIDArt.Vorlage
            Tabelle = New Datenbank.Tabelle(Me, "VorlagenDetail", "tblZuVorlageDetail",
                                    New Dictionary(Of String, Spalte) From {
                                    {"Id", New Spalte("VorDetID", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Vorlage)},
                                    {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
                                    {"Faktor", New Spalte("Faktor", Datenbank.DatenArt.DOUBLE_)},
                                    {"ProgrammID", New Spalte("PrgID", Datenbank.DatenArt.VARCHAR(40))},
                                    {"Vorlage", New Spalte("Vorlage", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Vorlage, "Id")},
                                    {"Schlag", New Spalte("Schlag", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Schlag, "Id")},
                                    {"Satz", New Spalte("Satz", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Satz, "Id")}
                                   })

        End Sub
        ''' <summary>
        ''' A detail without a Vorlage yields Nothing instead of the element. Otherwise the template
        ''' is fetched from the Vorlagen collection by Id rather than taken from o.Vorlage itself.
        ''' Any entry with the same Id is removed before adding, so a reload replaces the old detail
        ''' instead of doubling it.
        ''' </summary>
        Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
            If o.Vorlage Is Nothing Then Return Nothing
            With DirectCast(Datenmodel.Buchungen.Vorlagen(o.Vorlage.Id), Vorlagen.Vorlage)
                Dim done = .DetailListe.FirstOrDefault(Function(e) e.Id = o.id)
                If done IsNot Nothing Then .DetailListe.Remove(done)
                .DetailListe.Add(o)
            End With
            Return o
        End Function
        Public Class VorlagenDetail
            Inherits DatenElemetMaster
            Public Sub New(P As DatenMaster)
                parent = P
            End Sub
            Public Property Vorlage As Vorlagen.Vorlage
            Public Property Schlag As Datenmodel.GrundDaten.Schlaege.Schlag
            Public Property Satz As Datenmodel.GrundDaten.Saetze.Satz
            Public Property Faktor As Double
            ''' <summary>
            ''' The VARCHAR(40) column limits this value to 40 characters.
            ''' </summary>
            Public Property ProgrammID As String

        End Class

    End Class
End Namespace
