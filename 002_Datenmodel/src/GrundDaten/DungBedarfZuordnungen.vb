' Loads the table that links a fertilizer-requirement calculation to a Schlag and a Satz. For each
' loaded row it attaches a copy of that calculation to the Schlag's Duegebedarfsrechnugen list.
' DungBedarfswerte.Init builds and initialises it when its own table is in AccessAlt mode.
Imports Datenmodel.Datenbank
Imports Datenmodel.Stuff.KeyFunktionen

Namespace GrundDaten

    Public Class DungBedarfZuordnungen
        Inherits DatenMaster

        Sub New(ByVal Datenmodel As Daten)
            MyBase.New(Datenmodel)
            Variablenname = NameOf(Zuordnungsliste)
            MyType = GetType(DuBedZuordnung)
            ' Schlag, Satz and BedarfsRechnung are stored as UUID references, and BedarfsRechnung
            ' is read from the RechnungID column.
            Tabelle = New Tabelle(Me, "", "tblDüBedZuordnung",
                 New Dictionary(Of String, Spalte) From {
                    {"Id", New Spalte("", DatenArt.UUID, UUIDArt.DüBedarfZuordnung)},
                     {"Schlag", New Spalte("Schlag", DatenArt.UUID, UUIDArt.Schlag, "Id")},
                     {"Satz", New Spalte("Satz", DatenArt.UUID, UUIDArt.Satz, "Id")},
                     {"BedarfsRechnung", New Spalte("RechnungID", DatenArt.UUID, UUIDArt.Düngebedarf, "Id")}
                     }
            )
        End Sub

        Property Zuordnungsliste As New ObservableDictionary(Of Guid, DuBedZuordnung)

        Public Class DuBedZuordnung
            Inherits DatenElemetMaster

            Public Sub New(ByVal P As DatenMaster)
                parent = P
            End Sub
            Public Property Schlag As Schlaege.Schlag
            Public Property Satz As Saetze.Satz
            Public Property BedarfsRechnung As DungBedarfswerte.DuengeBedarf
        End Class

        Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
            Dim dz As DuBedZuordnung = TryCast(o, DuBedZuordnung)
            ' A row without an Id gets a fresh Guid, so the element can still be keyed.
            If dz.Id Is Nothing Then
                dz.Id = Guid.NewGuid
            End If
            Dim Rschlag As Schlaege.Schlag
            ' The target Schlag is looked up in Grunddaten.Schlaege by the Id of the Schlag
            ' reference, or else taken from the Satz's Schlag. With neither, the row is returned
            ' without being linked.
            If dz.Schlag Is Nothing Then
                If dz.Satz Is Nothing Then Return o
                If dz.Satz.Schlag Is Nothing Then Return o
                Rschlag = dz.Satz.Schlag

            Else
                Rschlag = Datenmodel.Grunddaten.Schlaege(dz.Schlag.Id.Value)
            End If

            If dz.BedarfsRechnung IsNot Nothing Then
                dz.BedarfsRechnung.Satz = dz.Satz
                dz.BedarfsRechnung.Schlag = dz.Schlag

                ' An entry with the same Id is removed first, so loading a mapping again replaces
                ' the calculation instead of duplicating it. A Clone is added, not the instance
                ' itself.
                Dim dub As DungBedarfswerte.DuengeBedarf = Rschlag.Duegebedarfsrechnugen.FirstOrDefault(Function(e) e.Id = dz.BedarfsRechnung.Id)
                If Not dub Is Nothing Then
                    Rschlag.Duegebedarfsrechnugen.Remove(dub)
                End If

                Rschlag.Duegebedarfsrechnugen.Add(dz.BedarfsRechnung.Clone)
            End If
            Return o
        End Function

    End Class

End Namespace
