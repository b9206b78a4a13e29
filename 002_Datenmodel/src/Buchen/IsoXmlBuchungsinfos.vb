' Holds IsoXml booking records in a Guid-keyed observable dictionary and describes how they map to
' a database table. The constructor sets `Variablenname`, which matches the dictionary property's
' name, together with the element type, the UUID kind and the `Tabelle` column schema. The nested
' `IsoXmlBuchungsInfo` class carries each record's values and links to its `Sammelbuchung`
' objects.
Imports System.Collections.ObjectModel
Imports Datenmodel.Datenbank
Imports Datenmodel.Stuff.KeyFunktionen

Namespace Buchen
Public Class IsoXmlBuchungsInfos
  Inherits DatenMaster

  Public Property IsoXmlBuchungsListe As New ObservableDictionary(Of Guid, IsoXmlBuchungsInfo)

  Public Sub New(Datenmodel As Daten)
    MyBase.New(Datenmodel)
    Variablenname = "IsoXmlBuchungsListe"
    MyType = GetType(IsoXmlBuchungsInfo)
    _datenArt = UUIDArt.IsoXmlBuchungsInfo
    ' Columns are keyed by property name and have no legacy column names. `Status` is stored as
    ' INT although the property is an `IsoXmlBuchungsStatus`.
    Me.Tabelle = New Datenbank.Tabelle(Me, "IsoXmlBuchungsInfo", "", New Dictionary(Of String, Spalte) From {
      {"Id", New Spalte("", DatenArt.UUID, UUIDArt.IsoXmlBuchungsInfo, Nothing, False, False)},
      {"Datum", New Spalte("", DatenArt.DATETIME)},
      {"Status", New Spalte("", DatenArt.INT)},
      {"TSKHashcode", New Spalte("", DatenArt.INT)},
      {"UnbekannteSchlaege", New Spalte("", DatenArt.BOOL)},
      {"UnbekannteMaschine", New Spalte("", DatenArt.BOOL)},
      {"DateiPfad", New Spalte("", DatenArt.LONGTEXT)}}, False, Nothing)
  End Sub


  Public Class IsoXmlBuchungsInfo
    Inherits DatenElemetMaster

    Public Sub New(P As DatenMaster)
      parent = P
    End Sub

    Public Property Datum As Date
    Public Property DateiPfad As String
    Public Property Status As IsoXmlBuchungsStatus
    Public Property TSKHashcode As Integer
    Public Property UnbekannteSchlaege As Boolean
    Public Property UnbekannteMaschine As Boolean

    ''' <summary>
    ''' This collection has no column in the table schema above.
    ''' </summary>
    Public Property SammelBuchungsListe As New ObservableCollection(Of Sammelbuchung)

    Public ReadOnly Property DateiExist As Boolean
      Get
        Return False
      End Get
    End Property
  End Class

End Class
End Namespace
