' Builds a recording sheet in an Excel worksheet for the current farm and year. The sheet lists
' every displayed field of that year, optionally only those whose main crop is the given crop.
' Each field takes a fixed block of seven rows. The block holds the field's number and name, its
' varieties and main crop, and the latest booking date of each booking area. Rows after the last
' block are hidden up to row 1580.
Imports System.Runtime.InteropServices

Namespace ExportExcel

Friend Class Erfassungsblatt
 Inherits ViewModelMaster



  Private Class BereichDatum

    Public Property Bereich As Datenmodel.Buchen.BuchungsBereich
    Public Property Datum As DateTime

  End Class

  ''' <summary>
  ''' xWS is late-bound and must expose Range. Kultur Nothing selects fields of every main crop.
  ''' </summary>
  Public Sub New(xWS As Object, Kultur As Datenmodel.GrundDaten.Kulturen.Kultur)

    xWS.range("A3").Value = DModell.AktuellerBetrieb.Name
    ' Season label, e.g. year 2024 gives "2023/2024".
    xWS.range("C1").Value = CStr(DModell.AktuellesJahr - 1) & "/" & CStr(DModell.AktuellesJahr)


    'Suchen der Schläge
    Dim z As Integer = 5

    Dim LSchlag As IEnumerable(Of Datenmodel.GrundDaten.Schlaege.Schlag)
    If Kultur Is Nothing Then
      LSchlag = From S In DModell.Grunddaten.Schlaege.SchlagListe.Values
                          Where (S.Betrieb Is DModell.AktuellerBetrieb _
                                 AndAlso S.Erntejahr = DModell.AktuellesJahr _
                                 AndAlso S.Anzeigen)

    Else
      LSchlag = From S In DModell.Grunddaten.Schlaege.SchlagListe.Values
                    Where (S.Betrieb Is DModell.AktuellerBetrieb _
                           AndAlso S.Erntejahr = DModell.AktuellesJahr _
                           AndAlso S.Anzeigen _
                           AndAlso S.Hauptkultur Is Kultur)

    End If

    For Each S In LSchlag

      ' E.g. SchlagNr "12", NutzNummer 2, Name "Nord" gives "12 / 2 Nord"; a NutzNummer of 0 or
      ' less adds no " / " part.
      Dim BuchungsNummer As String = S.SchlagNr
      If S.NutzNummer > 0 Then
        BuchungsNummer &= " / " & S.NutzNummer
      End If
      BuchungsNummer &= " " & S.Name

      xWS.Range("A" & CStr(z)).value = BuchungsNummer
      xWS.Range("D" & CStr(z)).Value = S.Hauptkultur.Name

      'Je Bereich das letzte Datum im Jahr ermitteln

      Dim Bereiche As New Dictionary(Of Datenmodel.Buchen.BuchungsBereich, BereichDatum)
      ' Keeps the latest FirstDate per booking area over all of the field's assignments. The first
      ' assignment of an area seeds the entry.
      For Each ZO In S.BuchungsZuordnungen.Values
        If Bereiche.ContainsKey(ZO.Sammelbuchung.Bereich) = False Then
          Dim BD As New BereichDatum With {.Bereich = ZO.Sammelbuchung.Bereich, .Datum = ZO.Sammelbuchung.FirstDate}
          Bereiche.Add(BD.Bereich, BD)
        End If
        If Bereiche(ZO.Sammelbuchung.Bereich).Datum < ZO.Sammelbuchung.FirstDate Then Bereiche(ZO.Sammelbuchung.Bereich).Datum = ZO.Sammelbuchung.FirstDate
      Next
      Dim Sorten As String = ""
      For Each Sorte In S.Sorten
        Sorten &= Sorte.Name & " "
      Next
      xWS.Range("B" & CStr(z)).value = Sorten

      For Each BS In Bereiche.Values
        Dim r As Integer = BS.Bereich
        Select Case BS.Bereich
          ' The area's enum value is the row offset within the block. Ernte goes to offset 6, the
          ' block's last row. Unbekannt and areas above Ernte are not written.
          Case Datenmodel.Buchen.BuchungsBereich.Unbekannt, Is > Datenmodel.Buchen.BuchungsBereich.Ernte
            Continue For
          Case Datenmodel.Buchen.BuchungsBereich.Ernte
            r = 6
        End Select
        xWS.Range("B" & CStr(z + r)).Value = BS.Datum.ToShortDateString

      Next
      z += 7

    Next

    ' With two fields z ends at 19, so rows 20 to 1580 are hidden.
    xWS.Range("A" & CStr(z + 1) & ":A1580").EntireRow.Hidden = True

  End Sub

End Class


End Namespace
