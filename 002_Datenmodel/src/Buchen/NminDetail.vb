' NminDetails maps Nmin sample records to the tblNminWerte table, and NminDetail holds the values
' of one sample. When rows come from the legacy store (AccessAlt), ElementIsCreated groups them
' into Sammelbuchungen. A row whose value, source and depth match an existing NminWert detail on
' the same date is merged into that Sammelbuchung as one more BuchungsZuordnung. Any other row
' gets a new Sammelbuchung. NminDetail derives a sampling depth and a total from the per-layer
' values when no explicit ones are set.
Imports Datenmodel.GrundDaten
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stuff
Imports Datenmodel.Datenbank

Namespace Buchen
Public Class NminDetails
   Inherits BuchungsDetailMaster

   ''' <summary>
   ''' ExecutionAndPublication makes concurrent first calls create exactly one client instance, and
   ''' that instance is bound to Daten.Instance rather than to any argument.
   ''' </summary>
   Private Shared ReadOnly _instance As New Lazy(Of NminDetails)(Function() New NminDetails(Daten.Instance), System.Threading.LazyThreadSafetyMode.ExecutionAndPublication)
   Public Shared Function Instance(datenmodel As Daten) As NminDetails
      ' On the server every call builds a new instance bound to the given datenmodel, while
      ' clients ignore the argument and share the lazy singleton.
      If Daten.isServer Then Return New NminDetails(datenmodel)
      Return _instance.Value
   End Function

   Private Sub New(datenmodel As Daten)
      MyBase.New(datenmodel)
      realParent = False
      Variablenname = "BuchungsDetailListe"
      MyType = GetType(NminDetail)
      _datenArt = UUIDArt.NminDetail
      ' Called last so that the table is built after MyType and _datenArt are set.
      ResetAll()
   End Sub

   Public Overrides Sub ResetAll()
      ' Keys are property names of NminDetail and the first Spalte argument is the database
      ' column; Sammelbuchung resolves to the grouping booking through its Id.
      Tabelle = New Tabelle(Me, "NminDetail", "tblNminWerte", New Dictionary(Of String, Spalte) From {
         {"Id", New Spalte("NMinID", DatenArt.UUID, UUIDArt.NminDetail)},
         {"geloescht", New Spalte("Gelöscht", DatenArt.BOOL)},
         {"NminHerkunft", New Spalte("Quelle", DatenArt.INT, UUIDArt.Stammdaten)},
         {"Tiefe", New Spalte("Tiefe", DatenArt.INT)},
         {"N0030", New Spalte("N0030", DatenArt.INT)},
         {"N3060", New Spalte("N3060", DatenArt.INT)},
         {"N6090", New Spalte("N6090", DatenArt.INT)},
         {"Nmin", New Spalte("Nmin", DatenArt.INT)},
         {"FileName", New Spalte("", DatenArt.VARCHAR(110))},
         {"ProbeNr", New Spalte("", DatenArt.VARCHAR(15))},
         {"Sammelbuchung", New Spalte("", DatenArt.UUID, UUIDArt.Sammelbuchung, "Id")}
      })
   End Sub

   ''' <summary>
   ''' Only legacy rows are handled: returning Nothing drops the row's own element because an
   ''' existing detail now stands for it, and returning o keeps it. Rows from other sources pass
   ''' through unchanged.
   ''' </summary>
   Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
      If Tabelle.AccessAlt Then
         For Each sammeldetail In Datenmodel.Buchungen.Sammelbuchungen.SammelbuchungsListe.Values
            If sammeldetail.Bereich = BuchungsBereich.NminWert Then
               For Each det As NminDetail In sammeldetail.Details
                  ' Matches need a non-null Nmin equal to the row's value, the same NminHerkunft
                  ' object by reference, and the same Tiefe.
                  If det.Nmin IsNot Nothing AndAlso det.Nmin = o.Nmin AndAlso det.NminHerkunft Is o.NminHerkunft _
                     And det.Tiefe = o.Tiefe Then
                     ' Only the first Zuordnung's date is compared, so a grouping is keyed by the
                     ' date it was first created with.
                     If sammeldetail.Zuordnungen(0).Datum = getDBItem(row, "Datum") Then
                        Dim bz As New BuchungsZuordnung(Datenmodel.Buchungen.BuchungsZuordnungen)
                        bz.Schlag = Datenmodel.Grunddaten.Schlaege(GetUUIDfromValue(UUIDArt.Schlag, getDBItem(row, "SchlagNr", DatenArt.UUID)))
                        bz.Datum = getDBItem(row, "Datum")
                        sammeldetail.Zuordnungen.Add(bz)
                        bz.Sammelbuchung = sammeldetail
                        bz.CreateNewId()
                        Datenmodel.Buchungen.BuchungsZuordnungen.addToMap(bz)
                        ' The new Zuordnung for this row's Schlag already hangs on the matched
                        ' Sammelbuchung, so the row's detail is not kept.
                        Return Nothing
                     End If
                  End If
               Next
            End If
         Next
         ' No match was found, so this sample starts its own NminWert Sammelbuchung with a single
         ' Zuordnung for the row's Schlag and date.
         Dim sb As New Sammelbuchung(Datenmodel.Buchungen.Sammelbuchungen)
         sb.CreateNewId()
         o.SammelBuchung = sb
         sb.Bereich = BuchungsBereich.NminWert
         Dim zuordnung As New BuchungsZuordnung(Datenmodel.Buchungen.BuchungsZuordnungen)
         zuordnung.Schlag = Datenmodel.Grunddaten.Schlaege(GetUUIDfromValue(UUIDArt.Schlag, getDBItem(row, "SchlagNr", DatenArt.UUID)))
         zuordnung.Datum = getDBItem(row, "Datum")
         sb.Zuordnungen.Add(zuordnung)
         zuordnung.Sammelbuchung = sb
         zuordnung.CreateNewId()
         Datenmodel.Buchungen.Sammelbuchungen.addToMap(sb)
         Datenmodel.Buchungen.BuchungsZuordnungen.addToMap(zuordnung)
      End If
      Return o
   End Function

End Class

Public Class NminDetail
   Inherits BuchungsDetailElementMaster

   Public Sub New(P As DatenMaster)
      parent = P
      Bereich = BuchungsBereich.NminWert
   End Sub

   Public Property Nmin As Integer?
   Public Property Tiefe As Integer
   ''' <summary>
   ''' An explicit Tiefe above 0 wins; otherwise the deepest layer with a positive value is used,
   ''' e.g. Tiefe 0, N6090 0, N3060 12 gives 60, and no layer values give 30. The setter discards
   ''' assigned values.
   ''' </summary>
   Public Property ProbenTiefe As Integer
      Get
         If Tiefe > 0 Then Return Tiefe
         If N6090 > 0 Then Return 90
         If N3060 > 0 Then Return 60
         Return 30
      End Get
      Set(value As Integer)
      End Set
   End Property
   Public Property N0030 As Integer
   Public Property N3060 As Integer
   Public Property N6090 As Integer
   Public Property NminHerkunft As StammdatenMaster.StammdatenElement
   Public Property ProbeNr As String
   Public Property Datum As Date
   Private _FileName As String
   Public Property FileName As String
      Get
         Return _FileName
      End Get
      Set(value As String)
         _FileName = value
      End Set
   End Property
   ''' <summary>
   ''' True only when FileName holds at least one non-whitespace character.
   ''' </summary>
   Public ReadOnly Property HatDatei As Boolean
      Get
         Return Not String.IsNullOrWhiteSpace(FileName)
      End Get
   End Property
   ''' <summary>
   ''' A positive Nmin is returned as is; a null or non-positive Nmin falls back to the layer sum,
   ''' e.g. Nothing with 20, 15 and 5 gives 40.
   ''' </summary>
   Public ReadOnly Property NminWert As Integer?
      Get
         If Nmin > 0 Then Return Nmin
         Return N0030 + N3060 + N6090
      End Get
   End Property
End Class

End Namespace
