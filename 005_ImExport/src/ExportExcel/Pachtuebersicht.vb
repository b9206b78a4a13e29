' Fills a worksheet with a lease overview. The header cells get the current farm's contact. The
' parcels are then filtered and sorted so that each owner's parcels sit next to each other. The
' loop keeps the current owner, the current district, a running row counter and the first data row
' of the current owner's block. It uses these to add owner headers, district headers, parcel rows
' and a SUM row at each owner change.
Imports System.ComponentModel
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.Stuff
Imports Datenmodel.GrundDaten.Eigentuemer
Imports Datenmodel.GrundDaten.Flurstuecke
Imports Datenmodel.GrundDaten.Gemarkungen
Imports Datenmodel.Stuff.KeyFunktionen

Namespace ExportExcel
  Class Pachtuebersicht
    Inherits ViewModelMaster
    ''' <summary>
    ''' xWS is late-bound, so every range and property call is resolved at run time against the
    ''' worksheet object.
    ''' </summary>
    Public Sub New(xWS As Object)
      xWS.range("B1").Value = DModell.AktuellerBetrieb.Kontakt.Vorname & " " & DModell.AktuellerBetrieb.Kontakt.Name
      xWS.range("B2").Value = DModell.AktuellerBetrieb.Kontakt.Strasse
      xWS.range("B4").Value = DModell.AktuellerBetrieb.Kontakt.PLZ & " " & DModell.AktuellerBetrieb.Kontakt.Ort

      ' Only shown parcels with an owner are kept, leaving out the two owner IDs that
      ' GetUUIDfromValue returns for Adresse values 0 and 1.
      Dim SortListe = New ListCollectionView(
                            (From F As Flurstueck In DModell.Grunddaten.Flurstuecke.FlurstuecksListe.Values
                             Where F.Anzeigen _
                             AndAlso F.Eigentuemer IsNot Nothing _
                             AndAlso (F.Eigentuemer.Id <> GetUUIDfromValue(UUIDArt.Adresse, 0, Nothing)) _
                             AndAlso (F.Eigentuemer.Id <> GetUUIDfromValue(UUIDArt.Adresse, 1, Nothing))).
                             ToList)

      ' The loop below starts a new block whenever the owner object changes, so this name-first
      ' sort is what groups each owner's parcels together.
      SortListe.SortDescriptions.Add(New SortDescription("Eigentuemer.Name", ListSortDirection.Ascending))
      SortListe.SortDescriptions.Add(New SortDescription("Gemarkung.Name", ListSortDirection.Ascending))
      SortListe.SortDescriptions.Add(New SortDescription("FlurNr", ListSortDirection.Ascending))
      SortListe.SortDescriptions.Add(New SortDescription("FlurstuecksNr", ListSortDirection.Ascending))
      SortListe.SortDescriptions.Add(New SortDescription("UnterNr", ListSortDirection.Ascending))

      Dim Eigentuemer As Eigner = Nothing
      Dim Gemarkung As Gemarkung = Nothing
      ' Rows 1 to 4 hold the header, and the first owner block starts at row 6 because the counter
      ' is raised before writing.
      Dim iZeile As Integer = 5
      Dim iStartZeile As Integer
      For Each Fl As Flurstueck In SortListe
        ' Owners are compared by reference, not by name or Id.
        If Eigentuemer IsNot Fl.Eigentuemer Then
          If Eigentuemer IsNot Nothing Then
            ' If the previous parcel ended at row 20, the sum goes in row 22 and covers M from
            ' iStartZeile to M21.
            iZeile += 2
            xWS.range("K" & iZeile).Value = "Summe"
            xWS.range("M" & iZeile) = "=SUM(M" & iStartZeile & ":M" & iZeile - 1 & ")"
          End If
          Eigentuemer = Fl.Eigentuemer
          iZeile += 1
          xWS.range("B" & iZeile).Value = "Verpächter"
          xWS.range("C" & iZeile).Value = Fl.Eigentuemer.Name
          xWS.range("F" & iZeile).Value = "Bankverbindung"
          xWS.range("H" & iZeile).Value = "IBAN"
          xWS.range("J" & iZeile).Value = Fl.Eigentuemer.IBAN
          iZeile += 1
          xWS.range("H" & iZeile).Value = "BIC"
          xWS.range("C" & iZeile).Value = String.Format("{0}, {1} {2}", Fl.Eigentuemer.Kontakt.Strasse, Fl.Eigentuemer.Kontakt.PLZ, Fl.Eigentuemer.Kontakt.Ort)
          ' The alignment of B1 and the fill colour of J3 are copied from the sheet, so the
          ' formatting follows whatever the worksheet already has.
          Dim Ausrichtung = xWS.Range("B1").HorizontalAlignment
          xWS.range("C" & iZeile & ":D" & iZeile).HorizontalAlignment = Ausrichtung
          xWS.range("J" & iZeile).Value = Fl.Eigentuemer.BIC

          Dim Fuellfarbe = xWS.Range("J3").Interior.Color
          xWS.Range("B" & iZeile - 1 & ":M" & iZeile).Interior.Color = Fuellfarbe
          iZeile += 1
          ' The sum range starts here, and the district rows inside it have no M value.
          iStartZeile = iZeile
          ' The district is reset so every owner block opens with a district line, even if the
          ' district matches the last parcel of the previous owner.
          Gemarkung = Nothing
        End If

        If Gemarkung IsNot Fl.Gemarkung Then
          Gemarkung = Fl.Gemarkung
          iZeile += 1
          xWS.range("B" & iZeile).Value = "Gemarkung"
          xWS.range("C" & iZeile).Value = Fl.Gemarkung.GemarkungsNr
          xWS.range("D" & iZeile).Value = Fl.Gemarkung.Name
          iZeile += 1
        End If
        iZeile += 1
        ' For example, FlurNr 3, FlurstuecksNr 12 and UnterNr 4 give "3 - 12/4".
        Dim FlNr As String = ""
        If Fl.FlurNr IsNot Nothing Then FlNr = Fl.FlurNr & " - "
        FlNr &= Fl.FlurstuecksNr
        If Fl.UnterNr IsNot Nothing Then FlNr &= "/" & Fl.UnterNr
        xWS.range("B" & iZeile).Value = FlNr
        xWS.range("C" & iZeile).Value = Fl.Name

        xWS.range("G" & iZeile).Value = "Katasterfläche:"
        xWS.range("I" & iZeile).Value = Fl.KatasterFlaeche
        xWS.range("J" & iZeile).Value = "ha"

        xWS.range("K" & iZeile).Value = "Pacht/ha"
        xWS.range("L" & iZeile).Value = "Flächenpacht"
        iZeile += 1
        xWS.range("B" & iZeile).Value = "Fällig am:"
        xWS.range("C" & iZeile).Value = Fl.Pachtfaelligkeit

        xWS.range("E" & iZeile).Value = "Pachtende:"
        ' Any error while writing the lease end is swallowed, and cell F then stays empty.
        Try
          If Fl.PachtEnde IsNot Nothing Then xWS.range("F" & iZeile).Value = Fl.PachtEnde
        Catch ex As Exception
        End Try

        xWS.range("G" & iZeile).Value = "Genutzte Fläche:"
        xWS.range("I" & iZeile).Value = Fl.NutzFlaeche
        xWS.range("J" & iZeile).Value = "ha"

        xWS.range("K" & iZeile).Value = Fl.Pachtpreis
        ' The lease amount is price per hectare times used area, for example 300 × 2.5 = 750, and
        ' these M cells feed the SUM formulas.
        xWS.range("M" & iZeile).Value = Fl.Pachtpreis * Fl.NutzFlaeche
      Next
      ' The loop only closes a block when the owner changes, so the last owner's sum is written
      ' here, and none at all if no parcel passed the filter.
      If Eigentuemer IsNot Nothing Then
        iZeile += 2
        xWS.range("K" & iZeile).Value = "Summe"
        xWS.range("M" & iZeile) = "=SUM(M" & iStartZeile & ":M" & iZeile - 1 & ")"
      End If

    End Sub

  End Class

End Namespace
