' Manages pasture (Weide) booking details: one lazily created shared instance on a client, or a
' new instance per call on a server. `ResetAll` maps the table to the legacy `tblWeidetagebuch`
' columns. When legacy Access rows are loaded, `ElementIsCreated` gives each row its own
' `Sammelbuchung` with one `BuchungsZuordnung`.
Imports Datenmodel.Datenbank
Imports Datenmodel.Stuff.KeyFunktionen

Namespace Buchen
  Public Class WeideDetails
    Inherits BuchungsDetailMaster

    Private Shared ReadOnly _instance As New Lazy(Of WeideDetails)(Function() New WeideDetails(Daten.Instance(0)), System.Threading.LazyThreadSafetyMode.ExecutionAndPublication)
    ''' <summary>
    ''' `datenmodel` is required here but is ignored on a client, where the shared instance uses
    ''' `Daten.Instance(0)`.
    ''' </summary>
    Public Shared Overloads Function Instance(datenmodel As Daten) As WeideDetails
      If Daten.isServer Then Return New WeideDetails(datenmodel)
      Return _instance.Value
    End Function

    Private Sub New(datenmodel As Daten)
      MyBase.New(datenmodel)
      realParent = False
      Variablenname = "BuchungsDetailListe"
      MyType = GetType(WeideDetail)
      _datenArt = UUIDArt.WeideDetail
      ResetAll()
    End Sub

    Public Overrides Sub ResetAll()
      ' `Tierart` is read from the legacy INT column `TierID` as a Stammdaten reference.
      ' `Sammelbuchung` stores the referenced booking's Id.
      Tabelle = New Datenbank.Tabelle(Me, "WeideDetail", "tblWeidetagebuch",
      New Dictionary(Of String, Spalte) From {
      {"Id", New Spalte("WeideID", DatenArt.UUID, UUIDArt.WeideDetail, Nothing, False, False)},
      {"geloescht", New Spalte("", DatenArt.BOOL)},
      {"Tage", New Spalte("Tage", DatenArt.INT)},
      {"Tierzahl", New Spalte("Tierzahl", DatenArt.DOUBLE_)},
      {"Stunden", New Spalte("Stunden", DatenArt.DOUBLE_)},
      {"Tierart", New Spalte("TierID", DatenArt.INT, UUIDArt.Stammdaten, Nothing, False, False)},
      {"Sammelbuchung", New Spalte("", DatenArt.UUID, UUIDArt.Sammelbuchung, "Id", False, False)}}, False, Nothing)
    End Sub

    ''' <summary>
    ''' Unlike other costs, legacy pasture rows are never merged. Each row gets a new booking
    ''' assigned to the field in `SchlagID` on the row's date, and both objects are registered
    ''' through `addToMap`.
    ''' </summary>
    Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
      If Tabelle.AccessAlt Then
        Dim SB As New Sammelbuchung(Datenmodel.Buchungen.Sammelbuchungen)
        SB.CreateNewId()
        o.SammelBuchung = SB
        SB.Bereich = BuchungsBereich.Weide
        Dim BZ As New BuchungsZuordnung(Datenmodel.Buchungen.BuchungsZuordnungen) With {
        .Schlag = Datenmodel.Grunddaten.Schlaege(GetUUIDfromValue(UUIDArt.Schlag, getDBItem(row, "SchlagID", DatenArt.UUID), Nothing).Value),
        .Datum = getDBItem(row, "Datum", Nothing)}
        SB.Zuordnungen.Add(BZ)
        BZ.Sammelbuchung = SB
        BZ.CreateNewId()
        Datenmodel.Buchungen.Sammelbuchungen.addToMap(SB)
        Datenmodel.Buchungen.BuchungsZuordnungen.addToMap(BZ)
      End If
      Return o
    End Function
  End Class

  Public Class WeideDetail
    Inherits BuchungsDetailElementMaster

    Public Sub New(P As DatenMaster)
      parent = P
      ' Marks the detail as a pasture entry, matching `BuchungsBereich.Weide` on bookings created
      ' above.
      Bereich = BuchungsBereich.Weide
    End Sub

    Public Property Tage As Integer
    Public Property Tierzahl As Double
    Public Property Stunden As Double
    Public Property Tierart As Stammdaten.Tierarten.Tierart
  End Class
End Namespace
