' Writes a harvest quantity list for the current farm and year into an Excel worksheet. Harvest
' bookings are collected once each from the displayed fields of the year. Every assignment of such
' a booking to a field of the current farm becomes one entry. The entries are sorted by farm, main
' crop and field number. They are written as grouped rows: a farm heading, then a crop heading
' with the crop's summed area, then one row per entry with area, rounded quantity and unit per
' hectare.
Imports System.Runtime.InteropServices
Imports System.Windows.Data

Namespace ExportExcel

Friend Class ErnteMengen
  Inherits ViewModelMaster

  Private Class ErnteData
    Public Property Schlag As Datenmodel.GrundDaten.Schlaege.Schlag
    Public Property ZO As Datenmodel.Buchen.BuchungsZuordnung
    Public Property Ernte As Datenmodel.Buchen.ErDetail
  End Class

  Public Sub New(xWS As Object)
    MyBase.New()

    'Daten für die Sortierung zusammenstellen
    Dim LSchlag As IEnumerable(Of Datenmodel.GrundDaten.Schlaege.Schlag) = From S In DModell.Grunddaten.Schlaege.SchlagListe.Values
                                                                            Where S.Erntejahr = DModell.AktuellesJahr _
                                                                                  AndAlso S.Betrieb Is DModell.AktuellerBetrieb _
                                                                                  AndAlso S.Anzeigen

    Dim LBuchung As New List(Of Datenmodel.Buchen.Sammelbuchung)
    Dim LListeEnet As New List(Of ErnteData)

    For Each S In LSchlag
      For Each ZO In S.BuchungsZuordnungen.Values
        If ZO.Anzeigen _
           AndAlso ZO.Sammelbuchung.Bereich = Datenmodel.Buchen.BuchungsBereich.Ernte _
           AndAlso ZO.Schlag.Betrieb Is DModell.AktuellerBetrieb Then
          ' A booking shared by several fields is reached once per field, so this list makes sure
          ' its entries are added only once.
          If LBuchung.Contains(ZO.Sammelbuchung) = False Then
            LBuchung.Add(ZO.Sammelbuchung)

            Dim Ernte As Datenmodel.Buchen.ErDetail = Nothing
            ' If a booking has several ErDetail entries, the last one wins.
            For Each D In ZO.Sammelbuchung.Details
              Dim ED As Datenmodel.Buchen.ErDetail = TryCast(D, Datenmodel.Buchen.ErDetail)
              If ED IsNot Nothing Then
                Ernte = ED
              End If
            Next
            ' All current-farm assignments of the booking are taken. Their fields are not
            ' rechecked for year or Anzeigen.
            For Each ZU In ZO.Sammelbuchung.Zuordnungen
              If ZU.Schlag.Betrieb Is DModell.AktuellerBetrieb Then
                LListeEnet.Add(New ErnteData With {.ZO = ZU, .Ernte = Ernte, .Schlag = ZU.Schlag})
              End If

            Next
          End If
        End If
      Next
    Next

    Dim LView As ComponentModel.ICollectionView
    LView = New ListCollectionView(LListeEnet)

    ' Sort keys are property paths resolved on ErnteData, applied in this order.
    LView.SortDescriptions.Add(New ComponentModel.SortDescription("Schlag.Betrieb.Name", ComponentModel.ListSortDirection.Ascending))
    LView.SortDescriptions.Add(New ComponentModel.SortDescription("Schlag.Hauptkultur.Name", ComponentModel.ListSortDirection.Ascending))
    LView.SortDescriptions.Add(New ComponentModel.SortDescription("Schlag.SchlagNr", ComponentModel.ListSortDirection.Ascending))

    Dim aktBetrieb As Datenmodel.GrundDaten.Betriebe.Betrieb = Nothing
    Dim akttkult As Datenmodel.GrundDaten.Kulturen.Kultur = Nothing

    Dim LListSchlag As New List(Of Datenmodel.GrundDaten.Schlaege.Schlag)


    ' Each increment precedes a write, so output starts at row 5. aktzeie holds the current crop
    ' heading row, 0 until the first heading.
    Dim aktZeile As Integer = 4
    Dim aktzeie As Integer
    Dim SummEinsatzFaeche As Double


    For Each E As ErnteData In LView

      If Not E.Schlag.Betrieb Is aktBetrieb Then
        aktZeile += 1
        xWS.range("B" & CStr(aktZeile)).Value = E.Schlag.Betrieb.Name
        aktBetrieb = E.Schlag.Betrieb
      End If

      If Not E.Schlag.Hauptkultur Is akttkult Then
        ' On a crop change the finished crop's sum goes into column E of its heading row.
        If aktzeie <> 0 Then
          xWS.range("E" & CStr(aktzeie)).Value = SummEinsatzFaeche
        End If
        SummEinsatzFaeche = 0

        aktZeile += 1
        aktzeie = aktZeile
        akttkult = E.Schlag.Hauptkultur
        xWS.range("B" & CStr(aktZeile)).Value = E.Schlag.Hauptkultur.Name
      End If

      aktZeile += 1

      xWS.range("C" & CStr(aktZeile)).Value = E.Schlag.SchlagNr
      xWS.range("D" & CStr(aktZeile)).Value = E.Schlag.Name
      xWS.range("F" & CStr(aktZeile)).Value = E.ZO.Einsatzflaeche

      If E.Ernte.Nebenprodukt = True Then
        xWS.range("D" & CStr(aktZeile)).Value = "Nebenprodukt"
      Else  'Summe der Einsatzfläche berechnen
        ' LListSchlag is never cleared, so a field's area counts once for the whole sheet, even if
        ' it appears again under another crop. By-product rows are never summed.
        If LListSchlag.Contains(E.ZO.Schlag) = False Then
          LListSchlag.Add(E.ZO.Schlag)
          SummEinsatzFaeche += E.ZO.Einsatzflaeche
        End If
      End If

      ' Dosage unit Id 24 rounds to 2 decimals and Id 22 to 3, e.g. 12.3456 gives 12.346. Any
      ' other unit rounds to whole numbers, using Math.Round's default to-even rule, so 12.5 gives
      ' 12.
      Dim RundAnz As Integer
      If E.Ernte.Mittel.DosierEH.Id = 24 Then
        RundAnz = 2

      ElseIf E.Ernte.Mittel.DosierEH.Id = 22 Then
        RundAnz = 3
      Else
        RundAnz = 0

      End If

      xWS.range("G" & CStr(aktZeile)).Value = Math.Round(E.Ernte.Menge, RundAnz)
      xWS.range("H" & CStr(aktZeile)).Value = E.Ernte.Mittel.DosierEH.Name & "/ha"

    Next

    ' The last crop's sum has no following crop change to write it, so it is written here.
    If aktzeie > 0 Then
      xWS.range("E" & CStr(aktzeie)).Value = SummEinsatzFaeche
    End If

  End Sub

End Class


End Namespace
