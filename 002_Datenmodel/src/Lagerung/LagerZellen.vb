' Keeps storage cells in a Guid-keyed observable dictionary and maps them to a "LagerZelle" table
' with id, deletion flag, name, capacity, a storage location reference and a unit. When an element
' is created from a row, it is also placed in its location's Zellen collection, where it replaces
' any earlier entry with the same id.
Namespace Lagerung
    Public Class LagerZellen
        Inherits DatenMaster
        Public Property ZellenListe As New ObservableDictionary(Of Guid, LagerZelle)


        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            Variablenname = "ZellenListe"
            MyType = GetType(LagerZelle)
            _datenArt = Stuff.KeyFunktionen.UUIDArt.LagerZelle


            Me.Tabelle = New Datenbank.Tabelle(Me, "LagerZelle", "", New Dictionary(Of String, Spalte) From {
             {"Id", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.LagerZelle)},
             {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
              {"Name", New Spalte("", Datenbank.DatenArt.VARCHAR(50))},
                  {"Kapazitaet", New Spalte("", Datenbank.DatenArt.DOUBLE_)},
                  {"Lager", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.LagerStandort, "Id")},
                   {"LagerEinheit", New Spalte("", Datenbank.DatenArt.INT, Stuff.KeyFunktionen.UUIDArt.Stammdaten)}
             }, False)
        End Sub
        Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
            ' Cells without a location join no location list but still pass through the base
            ' handling below.
            If o.Lager IsNot Nothing Then
                With DirectCast(o, LagerZelle)
                    ' Removing the matching entry first stops a reloaded row from appearing twice
                    ' and leaves the location holding the newest object.
                    Dim vorhanden = .Lager.Zellen.FirstOrDefault(Function(Z) Z.Id = o.id)
                    If vorhanden IsNot Nothing Then .Lager.Zellen.Remove(vorhanden)
                    .Lager.Zellen.Add(DirectCast(o, LagerZelle))
                End With
            End If

            Return MyBase.ElementIsCreated(o, row)
        End Function
        Public Class LagerZelle
                Inherits DatenElemetMaster
                Public Sub New(P As DatenMaster)
                    parent = P
                End Sub

                Public Property Name As String

                Public Property Lager As LagerStandorte.LagerStandort

                Public Property Kapazitaet As Double
                Public Property LagerEinheit As Stammdaten.StammdatenMaster.StammdatenElement


            End Class

        End Class

        End Namespace
