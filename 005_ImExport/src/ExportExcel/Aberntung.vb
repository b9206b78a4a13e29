' Writes a harvest report for the current farm and season into a late-bound Excel worksheet. The
' constructor fills the address header, then writes one block per vegetable field of that season,
' excluding deleted and permanent-crop fields. Each block shows the summed ordered and harvested
' quantities per unit, with a yield ratio where it can be computed. All writing goes through the
' shared row cursor i: SchlagEintragen and Eintragen each write at row i and then move it down, so
' they must be called in sheet order.
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.Buchen
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.BetriebsNummern
Imports Datenmodel.GrundDaten.Saetze
Imports Datenmodel.GrundDaten.Schlaege
Imports Datenmodel.Stammdaten.Einheiten

Namespace ExportExcel
  Public Class Aberntung
    Inherits ViewModelMaster

    ''' <summary>
    ''' Current worksheet row, shared by all methods.
    ''' </summary>
    Private i As Integer
    Private WS As Object
    ''' <summary>
    ''' Fill colour of the template cell H3, reused to shade each field's header row.
    ''' </summary>
    Private RefFarbe1 As Object

    Public Sub New(xWS As Object)
      WS = xWS
      RefFarbe1 = WS.Range("H3").Interior.Color
      WS.Range("B1").Value = DModell.AktuellerBetrieb.Kontakt.Vorname & " " & DModell.AktuellerBetrieb.Kontakt.Name
      WS.Range("B2").Value = DModell.AktuellerBetrieb.Kontakt.Strasse
      WS.Range("B4").Value = DModell.AktuellerBetrieb.Kontakt.PLZ & " " & DModell.AktuellerBetrieb.Kontakt.Ort
      ' Takes the first displayed number whose assigned number type has Id 1; if there is none, B5
      ' is left unchanged.
      Dim Bn As BetriebsNummer = DModell.AktuellerBetrieb.Betriebsnummern.Values.Where(Function(N) N.Anzeigen AndAlso N.ZugeordneteNummer.Id = 1).FirstOrDefault
      If Bn IsNot Nothing Then
        WS.Range("B5").Value = Bn.Nummer
      End If
      WS.Range("D6").Value = "Saison " & DModell.AktuellesJahr

      ' Sorted without WPF's views, so the sheet is written without WPF too.
      Dim ViewListe = DModell.Grunddaten.Schlaege.SchlagListe.Values _
                                           .Where(Function(S) S.Erntejahr = DModell.AktuellesJahr AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "G" AndAlso Not S.geloescht AndAlso Not S.Hauptkultur.Dauerkultur) _
                                           .OrderBy(Function(S) S.SchlagNr).ThenBy(Function(S) S.NutzNummer).ToList


      ' Data rows start at row 8, below the header cells.
      i = 8


      For Each Schlag As Schlag In ViewListe

        Dim BListe As List(Of BuchungsZuordnung) = Schlag.BuchungsZuordnungen.Values _
            .Where(Function(B) B.Sammelbuchung.Bereich = BuchungsBereich.Bestellung AndAlso Not B.geloescht AndAlso Not B.Sammelbuchung.geloescht).ToList
        Dim EListe As List(Of BuchungsZuordnung) = Schlag.BuchungsZuordnungen.Values _
              .Where(Function(B) B.Sammelbuchung.Bereich = BuchungsBereich.Ernte AndAlso Not B.geloescht AndAlso Not B.Sammelbuchung.geloescht).ToList

        ' A field grown in sets gets a header without a crop, then one block per set with its
        ' bookings filtered by B.Satz. Any other field shows its main crop and uses all of its
        ' bookings.
        If Schlag.Satzanbau AndAlso Schlag.SatzListe IsNot Nothing AndAlso Schlag.SatzListe.Count > 0 Then
          SchlagEintragen(Schlag, False)
          For Each S In Schlag.SatzListe
            Dim LBListe As List(Of BuchungsZuordnung) = Schlag.BuchungsZuordnungen.Values.Where(Function(B) B.Satz Is S AndAlso B.Sammelbuchung.Bereich = BuchungsBereich.Bestellung AndAlso Not B.geloescht AndAlso Not B.Sammelbuchung.geloescht).ToList
            Dim LEListe As List(Of BuchungsZuordnung) = Schlag.BuchungsZuordnungen.Values.Where(Function(B) B.Satz Is S AndAlso B.Sammelbuchung.Bereich = BuchungsBereich.Ernte AndAlso Not B.geloescht AndAlso Not B.Sammelbuchung.geloescht).ToList
            Eintragen(LBListe, LEListe, S)
          Next
        Else
          SchlagEintragen(Schlag, True)
          Eintragen(BListe, EListe, Nothing)
        End If
        ' Leaves a blank row after each field.
        i += 1
      Next
    End Sub

    ''' <summary>
    ''' Sums the ordered and harvested amounts per dosing unit and writes them side by side from the
    ''' same start row. Ordered totals go in D/E and harvested totals in G/H. The cursor is then
    ''' moved past the longer column plus one row.
    ''' </summary>
    Private Sub Eintragen(BListe As List(Of BuchungsZuordnung), EListe As List(Of BuchungsZuordnung), Satz As Satz)
      Dim B As BuchungsZuordnung
      If Satz IsNot Nothing Then
        ' A set with neither orders nor harvests gets no rows at all.
        If BListe.Count = 0 AndAlso EListe.Count = 0 Then Exit Sub
        WS.range("C" & i).Value = Satz.Name
        WS.range("F" & i).Value = Satz.Kultur.Name
        WS.range("H" & i).Value = Satz.Flaeche
        WS.range("I" & i).Value = "ha"
        i += 1
      End If

      Dim Dict As New Dictionary(Of Einheit, Double)
      For Each B In BListe
        For Each D As BuchungsDetailElementMaster In B.Sammelbuchung.Details
          Dim BD = TryCast(D, BeDetail)
          If BD IsNot Nothing AndAlso Not BD.geloescht Then
            ' When a total quantity is entered, it is multiplied by the unit's factor to reach the
            ' base unit: 2 in a unit with factor 100 adds 200. Otherwise the per-area amount is
            ' multiplied by the booked area.
            If Not Dict.ContainsKey(BD.Mittel.DosierEH) Then Dict(BD.Mittel.DosierEH) = 0.0
            If BD.GesamtMenge IsNot Nothing Then
              Dict(BD.Mittel.DosierEH) += BD.GesamtMenge * BD.Mittel.DosierEH.Faktor
            Else
              Dict(BD.Mittel.DosierEH) += BD.GrundMenge * B.Einsatzflaeche
            End If
          End If
        Next
      Next
      Dim Dict2 As New Dictionary(Of Einheit, Double)
      For Each B In EListe
        For Each D As BuchungsDetailElementMaster In B.Sammelbuchung.Details
          Dim ED = TryCast(D, ErDetail)
          If ED IsNot Nothing AndAlso Not ED.geloescht Then
            If Not Dict2.ContainsKey(ED.Mittel.DosierEH) Then Dict2(ED.Mittel.DosierEH) = 0.0
            If ED.GesamtMenge IsNot Nothing Then
              ' A harvest total is in the unit it was entered in: the packaging's, else the crop's.
              Dict2(ED.Mittel.DosierEH) += ED.GesamtMenge * If(ED.Verpackung IsNot Nothing, ED.Verpackung.DosierEH, ED.Mittel.DosierEH).Faktor
            Else
              Dict2(ED.Mittel.DosierEH) += ED.GrundMenge * B.Einsatzflaeche
            End If
          End If
        Next
      Next

      ' j is the block's start row, so the harvest column begins beside the order column.
      Dim j As Integer = i
      Dim MBe As Double = 0
      Dim MEr As Double = 0

      ' The totals are in the base unit of their type (factor 1: kg for dt), so its name goes
      ' beside them.
      Dim BasisEH = Function(EH As Einheit) DModell.Stammdaten.DosierEH.MapObject.Values.Cast(Of Einheit).First(Function(U) U.EHTyp = EH.EHTyp AndAlso U.Faktor = 1).Name
      For Each de In Dict
        WS.range("D" & i).Value = de.Value
        ' Only the last value is kept, which suffices because the ratio below requires exactly one
        ' unit per side.
        MBe = de.Value
        WS.range("E" & i).Value = BasisEH(de.Key)
        i += 1
      Next
      Dim j2 As Integer = i
      i = j
      For Each de In Dict2
        WS.range("G" & i).Value = de.Value
        MEr = de.Value
        WS.range("H" & i).Value = BasisEH(de.Key)
        i += 1
      Next

      ' The ratio goes on the last harvest row. For example, 1000 plants and 95 % give 9.5 %, and
      ' 1000 plants and 250 kg give 0.25 kg/Pfl.
      If Dict.Count = 1 AndAlso Dict2.Count = 1 AndAlso MBe > 0 AndAlso MEr > 0 Then
        Dim EH1 = Dict.First.Key
        Dim EH2 = Dict2.First.Key
        If (EH1.EHTyp = Einheit.EinheitTyp.Volumen OrElse EH1.EHTyp = Einheit.EinheitTyp.Anzahl OrElse EH1.EHTyp = Einheit.EinheitTyp.Pflanzen) Then
          If EH2.EHTyp = Einheit.EinheitTyp.Prozent Then
            WS.range("J" & i - 1).Value = Math.Round(MEr / MBe * 100.0, 1)
            WS.range("K" & i - 1).Value = "%"
          ElseIf EH2.EHTyp = Einheit.EinheitTyp.Gewicht Then
            WS.range("J" & i - 1).Value = Math.Round(MEr / MBe, 3)
            WS.range("K" & i - 1).Value = "kg/Pfl."
          End If
        End If
      End If

      ' With 3 order units and 1 harvest unit, i is j+1 here and j2 is j+3, so i becomes j+3.
      If i < j2 Then i = j2

      i += 1
    End Sub

    ''' <summary>
    ''' Writes a field's header row, shading columns B to K. The use number is shown only when above
    ''' 1, and the crop only when Kultur is true.
    ''' </summary>
    Private Sub SchlagEintragen(Slg As Schlag, Kultur As Boolean)
      WS.range("B" & i).Value = Slg.SchlagNr
      If Slg.NutzNummer > 1 Then WS.range("C" & i).Value = Slg.NutzNummer
      WS.range("D" & i).Value = Slg.Name
      If Kultur Then WS.range("F" & i).Value = Slg.Hauptkultur.Name
      WS.range("H" & i).Value = Slg.Flaeche
      WS.range("I" & i).Value = "ha"
      WS.Range("B" & i & ":K" & i).Interior.Color = RefFarbe1
      i += 1
    End Sub
  End Class

End Namespace
