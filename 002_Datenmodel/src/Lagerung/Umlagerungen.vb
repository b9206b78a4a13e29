' Holds stock transfers as LagerAktionMaster elements stored in the "Umlagerung" table, whose
' LagerNutzung, Mitarbeiter and ZielLager columns hold UUIDs of other data kinds. When an element
' is created, ElementIsCreated swaps it into the action lists of both its source and its target
' LagerNutzung, so the same transfer object then appears in both lists.
Imports Datenmodel.Lagerung.Umlagerungen
Imports Datenmodel.Stuff

Namespace Lagerung
    Public Class Umlagerungen
        Inherits DatenMaster
        Public Property UmlagerungsListe As New ObservableDictionary(Of Guid, Umlagerungen.Umlagerung)
        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            Variablenname = "UmlagerungsListe"
            MyType = GetType(Umlagerungen.Umlagerung)
            _datenArt = KeyFunktionen.UUIDArt.Umlagerung
            Tabelle = New Datenbank.Tabelle(Me, "Umlagerung", "", New Dictionary(Of String, Spalte) From {
                {"Id", New Spalte("", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Umlagerung)},
                {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
                {"LagerNutzung", New Spalte("", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.LagerNutzung, "Id")},
                {"Mitarbeiter", New Spalte("", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Mitarbeiter, "Id")},
                {"Datum", New Spalte("", Datenbank.DatenArt.DATETIME)},
                {"Menge", New Spalte("", Datenbank.DatenArt.DOUBLE_)},
                {"ProduktId", New Spalte("", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Betriebsmittel)},
                {"ProduktTyp", New Spalte("", Datenbank.DatenArt.INT)},
                {"ZielLager", New Spalte("", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.LagerNutzung, "Id")}
                                    })
        End Sub

        ''' <summary>
        ''' o is untyped, so LagerNutzung, ZielLager and Id are resolved by late binding at run
        ''' time; in each list the entry with the same Id is removed before the transfer itself is
        ''' added, so the transfer takes that entry's place rather than sitting beside it.
        ''' </summary>
        Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
            If o.LagerNutzung IsNot Nothing Then
                Dim lager As LagerNutzungen.LagerNutzung = o.Lagernutzung
                Dim aktion As LagerAktionMaster = lager.LagerAktionsListe.FirstOrDefault(Function(A) A.Id = o.id)
                lager.LagerAktionsListe.Remove(aktion)
                o.LagerNutzung.LagerAktionsListe.Add(o)
            End If

            If o.ZielLager IsNot Nothing Then
                Dim lager As LagerNutzungen.LagerNutzung = o.Ziellager
                Dim aktion As LagerAktionMaster = lager.LagerAktionsListe.FirstOrDefault(Function(A) A.Id = o.id)
                lager.LagerAktionsListe.Remove(aktion)
                lager.LagerAktionsListe.Add(o)
            End If


            Return MyBase.ElementIsCreated(o, row)
        End Function

        Public Class Umlagerung
            Inherits LagerAktionMaster
            Public Sub New(P As DatenMaster)
                Me.parent = P
                ' Fixing AktionsTyp here is what marks this LagerAktionMaster as a transfer rather
                ' than another kind of storage action.
                AktionsTyp = LagerAktionsTyp.Umlagerung
            End Sub

            ''' <summary>
            ''' ProduktTyp is cast to a UUIDArt to pick the collection, and ProduktId then indexes
            ''' into it; any exception on the way, such as an unknown kind or id, yields Nothing
            ''' instead.
            ''' </summary>
            ReadOnly Property Produkt As DatenElemetMaster
                Get
                    Try
                        Return parent.Datenmodel.getObjectByUUIDArt(CType(ProduktTyp, KeyFunktionen.UUIDArt))(ProduktId)
                    Catch ex As Exception
                        Return Nothing
                    End Try

                End Get
            End Property
            Public Property ProduktId As Guid

            Public Property ProduktTyp As Integer

            Public Property Menge As Double
            Public Property ZielLager As LagerNutzungen.LagerNutzung

        End Class
    End Class
End Namespace
