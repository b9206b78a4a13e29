' Defines the packaging collection Verpackungsliste, keyed by Guid, and its element Verpackung. A
' Verpackung is a named quantity expressed in a dosing unit taken from the Einheiten master data.
Imports Datenmodel.Datenbank
Imports Datenmodel.Stammdaten.Einheiten
Imports Datenmodel.Stuff.KeyFunktionen

Namespace GrundDaten
Partial Public Class Verpackungen
  Inherits DatenMaster
  Public Sub New(Datenmodel As Daten)
    MyBase.New(Datenmodel)
    _Verpackungsliste = New ObservableDictionary(Of Guid, Verpackung)
    HauptKlasse = True
    Variablenname = "Verpackungsliste"
    MyType = GetType(Verpackung)
    _datenArt = UUIDArt.Verpackung
    ' Unlike the other collections here, the legacy table name and every source column name are
    ' empty. No ElementIsCreated override adjusts loaded rows.
    Tabelle = New Datenbank.Tabelle(Me, "Verpackung", "", New Dictionary(Of String, Spalte) From {
        {"Id", New Spalte("", DatenArt.UUID, UUIDArt.Verpackung)},
        {"geloescht", New Spalte("", DatenArt.BOOL)},
        {"Name", New Spalte("", DatenArt.VARCHAR(50))},
        {"DosierEH", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten)},
        {"Menge", New Spalte("", DatenArt.DOUBLE_)}
      })
  End Sub

  Public Property Verpackungsliste As ObservableDictionary(Of Guid, Verpackung)


  Public Class Verpackung
    Inherits DatenElemetMaster

    Public Sub New(P As DatenMaster)
      parent = P
    End Sub

    Public Property DosierEH As Einheit
    Public Property Name As String
    ''' <summary>
    ''' Nullable, so a packaging can exist without a known quantity.
    ''' </summary>
    Public Property Menge As Double?
  End Class


End Class
End Namespace
