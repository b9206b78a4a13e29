' PSDetails maps Pflanzenschutz detail records to tblPSEinsatz and hooks into loading and
' registration. For legacy rows, ElementIsCreated attaches each row to the Sammelbuchung of its
' PsMasnahme Zuordnung and drops rows that do not belong there. It also rescales quantity and
' price by the product's dosing unit. addToMap then swaps legacy records that carry a BlattDuenger
' for an MdDetail. For current data, planned bookings rerun their Auflagen, and details without a
' Sammelbuchung are flagged deleted; UpdateElement notifies the Schlag and Satz of every
' Zuordnung.
Imports Datenmodel.GrundDaten
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stuff
Imports Datenmodel.Datenbank
Imports Datenmodel.Neu
Imports Datenmodel.Neu.Buchungen

Namespace Buchen
Public Class PSDetails
   Inherits BuchungsDetailMaster

   Private Shared ReadOnly _instance As New Lazy(Of PSDetails)(Function() New PSDetails(Daten.Instance), System.Threading.LazyThreadSafetyMode.ExecutionAndPublication)
   Public Shared Function Instance(datenmodel As Daten) As PSDetails
      ' On the server each call gets a new instance for the given datenmodel; clients share one
      ' lazy instance bound to Daten.Instance.
      If Daten.isServer Then Return New PSDetails(datenmodel)
      Return _instance.Value
   End Function

   Private Sub New(datenmodel As Daten)
      MyBase.New(datenmodel)
      realParent = False
      Variablenname = "BuchungsDetailListe"
      MyType = GetType(PsDetail)
      _datenArt = UUIDArt.PsDetail
      ResetAll()
   End Sub
   ''' <summary>
   ''' die Tabelle und Mapping wird erstellt, spalten werden initialisiert etc => die globalen Variablen werden initialisiert
   ''' Use this never, only in TabellenHandler
   ''' </summary>
   Public Overrides Sub ResetAll()
      ' Mittel and Ind1 to Ind5 resolve to their referenced objects through Id; the legacy Menge
      ' and PreisPS columns feed GrundMenge and GrundPreis.
      Tabelle = New Tabelle(Me, "PflanzenschutzDetail", "tblPSEinsatz", New Dictionary(Of String, Spalte) From {
         {"Id", New Spalte("PsKombiID", DatenArt.UUID, UUIDArt.PsDetail)},
         {"geloescht", New Spalte("Gelöscht", DatenArt.BOOL)},
         {"Mittel", New Spalte("PSNr", DatenArt.UUID, UUIDArt.Pflanzenschutzmittel, "Id")},
         {"GrundPreis", New Spalte("PreisPS", DatenArt.DOUBLE_)},
         {"PSGrund", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten)},
         {"BlattDuenger", New Spalte("BlattDünger", DatenArt.UUID, UUIDArt.Mineraldünger)},
         {"Ind1", New Spalte("Ind1", DatenArt.UUID, UUIDArt.PSIndikation, "Id")},
         {"Ind2", New Spalte("Ind2", DatenArt.UUID, UUIDArt.PSIndikation, "Id")},
         {"Ind3", New Spalte("Ind3", DatenArt.UUID, UUIDArt.PSIndikation, "Id")},
         {"Ind4", New Spalte("Ind4", DatenArt.UUID, UUIDArt.PSIndikation, "Id")},
         {"Ind5", New Spalte("Ind5", DatenArt.UUID, UUIDArt.PSIndikation, "Id")},
         {"GrundMenge", New Spalte("Menge", DatenArt.DOUBLE_)},
         {"GesamtMenge", New Spalte("", DatenArt.DOUBLE_)},
         {"Sammelbuchung", New Spalte("", DatenArt.UUID, UUIDArt.Sammelbuchung, "Id")}
      })
   End Sub

   ''' <summary>
   ''' A legacy record is converted only when its Sammelbuchung's first Zuordnung is the one it was
   ''' loaded for and it names a BlattDuenger. The MdDetail keeps the same Id, amount, price and
   ''' Sammelbuchung and is handed to the base addToMap in place of the original.
   ''' </summary>
   Public Overrides Function addToMap(o As Object) As Object
      If Tabelle.AccessAlt Then
         If o.SammelBuchung.Zuordnungen(0).Id = o.BasisIdAlt Then
            If TypeOf (o) IsNot MdDetail AndAlso o.BlattDuenger IsNot Nothing Then
               Dim det As New MdDetail(MDDetails.Instance(Datenmodel))
               det.Bereich = BuchungsBereich.Mineraldüngung
               det.Id = o.Id
               det.Menge = o.Menge
               det.Mittel = Datenmodel.Betriebsmittel.Mineralduenger(If(o.BlattDuenger, New Guid))
               det.Preis = o.Preis
               det.Sammelbuchung = o.SammelBuchung
               det.BasisIdAlt = If(o.BasisIdAlt, New Guid)
               o = det
            End If
         End If
      End If
      Return MyBase.addToMap(o)
   End Function

   ''' <summary>
   ''' Legacy rows are kept only if their PsMasnahme Zuordnung is known, belongs to a Pflanzenschutz
   ''' Sammelbuchung and is its first non-deleted Zuordnung. As a result, one row per Sammelbuchung
   ''' yields the detail.
   ''' </summary>
   Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
      If Tabelle.AccessAlt Then
         Dim id = getDBItem(row, "PsKombiID")
         o.BasisIdAlt = GetUUIDfromValue(UUIDArt.BuchungsZuordnung, getDBItem(row, "PsMasnahme", DatenArt.UUID))
         If Not Datenmodel.Buchungen.BuchungsZuordnungen.BuchungsZuordnungsListe.ContainsKey(o.BasisIdAlt) Then Return Nothing
         o.Sammelbuchung = Datenmodel.Buchungen.BuchungsZuordnungen.BuchungsZuordnungsListe(o.BasisIdAlt)?.Sammelbuchung
         If Not o.Sammelbuchung?.Bereich = BuchungsBereich.Pflanzenschutz Then Return Nothing
         For Each bz As BuchungsZuordnung In o.Sammelbuchung.Zuordnungen
            If Not bz.geloescht Then
               ' Only the first non-deleted Zuordnung is compared, and the loop stops after it.
               If Not bz.Id = CType(o.BasisIdAlt, Guid?) Then Return Nothing
               Exit For
            End If
         Next
         If Not o.Sammelbuchung.Bereich = BuchungsBereich.Pflanzenschutz Then Return Nothing
         Dim g As Integer = getDBItem(row, "Grund")
         ' Grund codes above 30 are mapped to the PSGrund element 30; lower codes leave PSGrund as
         ' loaded.
         If g > 30 Then o.PSGrund = Datenmodel.Stammdaten.PSGrund.GetElement(30)

         ' Amount and price are scaled in opposite directions so their product stays the same,
         ' e.g. Faktor 1000 turns 0.5 at 2000 into 500 at 2.
         If o.Mittel IsNot Nothing AndAlso o.Mittel.DosierEH IsNot Nothing Then
            o.GrundMenge *= o.Mittel.DosierEH.Faktor
            o.GrundPreis /= o.Mittel.DosierEH.Faktor
         End If
      Else
         ' Current data: a planned Sammelbuchung that really lists this detail reruns Auflagen,
         ' and a detail without a Sammelbuchung is marked deleted.
         Dim detail As PsDetail = CType(o, PsDetail)
         If detail.Sammelbuchung IsNot Nothing Then
            If detail.Sammelbuchung?.Status = BuchungsStatus.Planung AndAlso detail.Sammelbuchung?.Details?.FirstOrDefault(Function(det As BuchungsDetailElementMaster) det.Id = detail.Id) IsNot Nothing Then
               detail.Sammelbuchung.Auflagen()
            End If
         Else
            detail.geloescht = True
         End If
      End If
      Return o
   End Function
   ''' <summary>
   ''' Each Zuordnung's Schlag and Satz are notified; the null-conditional calls skip Zuordnungen
   ''' that lack one.
   ''' </summary>
   Friend Overrides Sub UpdateElement(o As Object)
      For Each bz As BuchungsZuordnung In CType(o, PsDetail).Sammelbuchung.Zuordnungen
         bz.Schlag?.OnBuchungszuordnungenChanged()
         bz.Satz?.OnBuchungszuordnungenChanged()
      Next
   End Sub

End Class

End Namespace
