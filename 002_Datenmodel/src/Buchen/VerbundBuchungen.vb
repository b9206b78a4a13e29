' Models links between two collective bookings and keeps each booking's list of links in step as
' rows are loaded. VerbundBuchungen sets up the "Verbundbuchung" table. In that table, the
' Sammelbuchung and VerbundeneBuchung columns both reference Sammelbuchung records by their Id.
' When a row becomes an element, the override hangs it on the VerbundBuchungen collection of its
' owning Sammelbuchung.
Namespace Buchen
    Public Class VerbundBuchungen
        Inherits Datenmodel.DatenMaster
        Public Property GebuchteSBListe As New ObservableDictionary(Of Guid, VerbundBuchung)

        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            Variablenname = "GebuchteSBListe"
            MyType = GetType(VerbundBuchung)
            _datenArt = Stuff.KeyFunktionen.UUIDArt.Sammelbuchung
            Tabelle = New Datenbank.Tabelle(Me, "Verbundbuchung", "",
                                    New Dictionary(Of String, Spalte) From {
                                    {"Id", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Sammelbuchung)},
                                    {"Sammelbuchung", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Sammelbuchung, "Id")},
                                    {"VerbundeneBuchung", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Sammelbuchung, "Id")}
                                   })

        End Sub

        ''' <summary>
        ''' Replaces rather than appends. An existing entry with the same Id is removed first, so
        ''' loading the row for Id X twice leaves exactly one entry, the newest instance. A link
        ''' without a Sammelbuchung is returned unattached.
        ''' </summary>
        Protected Overrides Function ElementIsCreated(o2 As Object, row As DataRow) As Object
            With CType(o2, VerbundBuchung)
                If .Sammelbuchung IsNot Nothing Then
                    Dim done = .Sammelbuchung.VerbundBuchungen.FirstOrDefault(Function(e) e.Id = .Id)
                    If done IsNot Nothing Then .Sammelbuchung.VerbundBuchungen.Remove(done)
                    .Sammelbuchung.VerbundBuchungen.Add(o2)

                End If
            End With
            Return o2
        End Function
        Public Class VerbundBuchung
            Inherits DatenElemetMaster
            Public Sub New(P As DatenMaster)
                parent = P
            End Sub
            Public Property Sammelbuchung As Sammelbuchung
            Public Property VerbundeneBuchung As Sammelbuchung
        End Class
    End Class
End Namespace
