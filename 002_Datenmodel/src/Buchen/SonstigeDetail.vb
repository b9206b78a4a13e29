' Manages "other costs" booking details: one lazily created shared instance on a client, or a new
' instance per call on a server. `ResetAll` defines the table and maps it to the legacy
' `tblZuKosten` columns. When legacy Access rows are loaded, `ElementIsCreated` restores the sign
' convention and rebuilds `Sammelbuchung` and `BuchungsZuordnung` links. Matching rows are merged
' into one existing booking.
Imports Datenmodel.Datenbank
Imports Datenmodel.Stuff.KeyFunktionen

Namespace Buchen
  Public Class SonstigeDetails
    Inherits BuchungsDetailMaster

    Private Shared ReadOnly _instance As New Lazy(Of SonstigeDetails)(Function() New SonstigeDetails(Daten.Instance(0)), System.Threading.LazyThreadSafetyMode.ExecutionAndPublication)
    ''' <summary>
    ''' On a client the argument is ignored and the instance is bound to `Daten.Instance(0)`. On a
    ''' server each call builds a new master for the given model.
    ''' </summary>
    Public Shared Overloads Function Instance(Optional datenmodel As Daten = Nothing) As SonstigeDetails
      If Daten.isServer Then Return New SonstigeDetails(datenmodel)
      Return _instance.Value
    End Function

    Private Sub New(datenmodel As Daten)
      MyBase.New(datenmodel)
      realParent = False
      Variablenname = "BuchungsDetailListe"
      MyType = GetType(SonstigeDetail)
      _datenArt = UUIDArt.SonstigeKosten
      ' `ResetAll` must run after `_datenArt` is set, because the Id column uses the same UUID
      ' kind.
      ResetAll()
    End Sub

    Public Overrides Sub ResetAll()
      ' Named columns map properties to old column names, for example `GrundPreis` to `Betrag`.
      ' `Sammelbuchung` stores the referenced booking's Id.
      Tabelle = New Datenbank.Tabelle(Me, "SonstigeDetail", "tblZuKosten",
      New Dictionary(Of String, Spalte) From {
      {"Id", New Spalte("KostenID", DatenArt.UUID, UUIDArt.SonstigeKosten, Nothing, False, False)},
      {"geloescht", New Spalte("", DatenArt.BOOL)},
      {"GrundPreis", New Spalte("Betrag", DatenArt.DOUBLE_)},
      {"GesamtMenge", New Spalte("", DatenArt.DOUBLE_)},
      {"Einnahme", New Spalte("", DatenArt.BOOL)},
      {"Zweck", New Spalte("Bezeichnung", DatenArt.VARCHAR(50))},
      {"Sammelbuchung", New Spalte("", DatenArt.UUID, UUIDArt.Sammelbuchung, "Id", False, False)}}, False, Nothing)
    End Sub

    Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
      ' Legacy rows store expenses as negative prices. -25 becomes 25, while 40 stays 40 and is
      ' flagged as income.
      If Tabelle.AccessAlt Then
        'Preis*-1 for old saved data
        If o.Preis < 0 Then
          o.Preis = o.Preis * -1
        Else
          o.Einnahme = True
        End If


        Dim SB As Sammelbuchung



        '### Special case for "SonstigeKosten"
        For Each sb2 As Sammelbuchung In Datenmodel.Buchungen.Sammelbuchungen.SammelbuchungsListe.Values
          If sb2.Bereich = BuchungsBereich.SonstigeKosten Then
            For Each de As SonstigeDetail In sb2.Details
              If de.Preis = o.Preis AndAlso de.Zweck = o.Zweck AndAlso de.Einnahme = o.Einnahme Then
                ' This reads the first assignment, and every booking created below gets one before
                ' it is registered.
                If sb2.Zuordnungen(0).Datum = getDBItem(row, "Datum", Nothing) Then
                  'there is a fitting Sammelbuchung
                  Dim zuordnung As New BuchungsZuordnung(Datenmodel.Buchungen.BuchungsZuordnungen) With {
                  .Schlag = Datenmodel.Grunddaten.Schlaege(GetUUIDfromValue(UUIDArt.Schlag, getDBItem(row, "SchlagNr", DatenArt.UUID), Nothing).Value),
                  .Datum = getDBItem(row, "Datum", Nothing)}
                  sb2.Zuordnungen.Add(zuordnung)
                  zuordnung.Sammelbuchung = sb2
                  zuordnung.CreateNewId()
                  Datenmodel.Buchungen.BuchungsZuordnungen.addToMap(zuordnung)
                  Return Nothing
                End If
              End If
            Next
          End If
        Next
        '### Initial, if no fitting Sammelbuchung is found
        SB = New Sammelbuchung(Datenmodel.Buchungen.Sammelbuchungen)
        SB.CreateNewId()
        o.SammelBuchung = SB
        SB.Bereich = BuchungsBereich.SonstigeKosten
        Dim BZ As New BuchungsZuordnung(Datenmodel.Buchungen.BuchungsZuordnungen) With {
        .Schlag = Datenmodel.Grunddaten.Schlaege(GetUUIDfromValue(UUIDArt.Schlag, getDBItem(row, "SchlagNr", DatenArt.UUID), Nothing).Value),
        .Datum = getDBItem(row, "Datum", Nothing)}
        SB.Zuordnungen.Add(BZ)
        BZ.Sammelbuchung = SB
        BZ.CreateNewId()
        Datenmodel.Buchungen.Sammelbuchungen.addToMap(SB)
        Datenmodel.Buchungen.BuchungsZuordnungen.addToMap(BZ)

      End If

      ' For non-legacy tables the element is returned unchanged.
      Return o
    End Function

  End Class

  Public Class SonstigeDetail
    Inherits BuchungsDetailElementMaster

    Public Sub New(P As DatenMaster)
      parent = P
      ' This `Bereich` value is what the matching loop above filters on.
      Bereich = BuchungsBereich.SonstigeKosten
    End Sub

    Public Property Einnahme As Boolean
    Public Property Zweck As String
  End Class
End Namespace
