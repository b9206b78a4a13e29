' Loads sketches from the old Access table tblSchlagSkizzen by reusing the GeoDaten column setup,
' renaming its columns and dropping GeoID. If a sketch has the same geometry text as an existing
' GeoDaten entry, only that entry's Name and Datum are updated; otherwise the sketch gets an Id
' derived from SkID.
Namespace GrundDaten
Public Class Skizzen
    Inherits GeoDaten
    Sub New(Datenmodel As Daten)
        MyBase.New(Datenmodel)
        Tabelle.AccessName = "tblSchlagSkizzen"
        Tabelle.DatenbankArt = Datenbank.DatenbankArt.AccessAlt
        Tabelle.spalten.Remove("GeoID")
        For Each spalte In Tabelle.spalten
            Select Case spalte.Key
                Case "Id"
                    spalte.Value.AccessName = "SkID"
                Case "Name"
                    spalte.Value.AccessName = "Bezeichnung"
                Case "Datum"
                    spalte.Value.AccessName = "Datum"
                Case "GData"
                    spalte.Value.AccessName = "Skizze"
            End Select
        Next
    End Sub

    Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
        For Each _geodata In Datenmodel.Grunddaten.GeoDaten.GeometrieListe.Values
            ' Both strings are trimmed before comparing, so differences only in surrounding
            ' whitespace still count as a match; entries without GData are skipped.
            If _geodata.GData IsNot Nothing AndAlso _geodata.GData.Trim = o.GData.Trim Then
                _geodata.Name = o.Name
                _geodata.Datum = o.Datum
                Return Nothing
            End If
        Next
        o.Id = Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Skizze, getDBItem(row, "SkID"))
        Return o

    End Function

End Class
End Namespace
