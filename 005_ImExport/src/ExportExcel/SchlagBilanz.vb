' Fills an Excel workbook, passed in as a late-bound object, with nutrient figures. Each field
' (Schlag), or each planting (Satz) of a field, gets a two-row block. Open stores the workbook in
' xWB, unprotects six fixed sheets, selects the fields and writes each block's field data into an
' "_B" sheet. It then hands the same row number to DAus, which writes nutrient sums into the
' matching "_V" sheet. Arable and grassland blocks keep separate row counters, which Protect
' finally uses to hide the unused rows of each sheet. DAus and DPlan read xWB, so they rely on
' Open having set it first.
Imports Datenmodel
Namespace ExportExcel
Friend Class SchlagBilanz
    Inherits ExcelExportMaster

    ''' <summary>
    ''' Workbook set by Open and read by DAus and DPlan to look up sheets by name.
    ''' </summary>
    Private xWB As Object

    Public Sub Open(WorkBook As Object, Kultur As Datenmodel.GrundDaten.Kulturen.Kultur, Schlaege As List(Of Datenmodel.GrundDaten.Schlaege.Schlag))

        Me.xWB = WorkBook
        Me.Unprotect(Me.xWB)

        ' Row counters for the "Acker" and "Grünland" sheets. Each is raised by 2 before use, so
        ' the first block starts on row 10 and also uses row 11. For example, three arable blocks
        ' leave iA at 14.
        Dim iA As Integer = 8, iG As Integer = 8
        ' xWSA stays on "Acker_V", while xWSG is reassigned to the target "_B" sheet for every
        ' block below.
        Dim xWSA As Object = xWB.Sheets("Acker_V")
        Dim xWSG As Object = xWB.Sheets("Acker_B")


        ' The named header cells are written on "Acker_B" only.
        xWSG.Range("UNummer") = DModell.AktuellerBetrieb.BetriebsNummer
        xWSG.Range("Name") = DModell.AktuellerBetrieb.Name
        xWSG.Range("Jahr") = DModell.AktuellesJahr


        Dim iR As Integer, iCount As Integer

        Dim list As List(Of Datenmodel.GrundDaten.Schlaege.Schlag)

        ' A given Kultur takes precedence: current operation, current year, displayed fields whose
        ' main crop is that Kultur, sorted by SchlagNr, with no category "X" exclusion. A given
        ' Schlaege list is used in its own order, dropping only category key "X", with no
        ' operation or year filter. Otherwise all displayed fields of the current operation and
        ' year except category "X" are taken.
        If Kultur IsNot Nothing Then
            list = DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(S) S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Erntejahr = DModell.AktuellesJahr AndAlso S.Anzeigen = True AndAlso S.Hauptkultur Is Kultur).OrderBy(Function(S) S.SchlagNr).ToList
        ElseIf Schlaege IsNot Nothing Then
            list = Schlaege.Where(Function(S) S.Hauptkultur.Kulturgruppe.KulturKategorie.Key <> "X").ToList
        Else
            list = DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(S) S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Erntejahr = DModell.AktuellesJahr AndAlso S.Anzeigen = True AndAlso S.Hauptkultur.Kulturgruppe.KulturKategorie.Key <> "X").OrderBy(Function(S) S.SchlagNr).ToList
        End If

        ' An exception ends the loop and is shown in a message box. Protect below still runs with
        ' whatever counter values were reached.
        Try
            For Each Schlag In list

                iCount = iCount + 1
                ' iCount runs from 1 to list.Count, so the last report equals the total.
                OnProgress(iCount, list.Count, "Schlagbilanz: " & Schlag.Name)

                ' Main crop category Id 2 goes to the grassland sheets; every other category goes
                ' to the arable sheets.
                If Schlag.Hauptkultur.Kulturgruppe.KulturKategorie.Id = 2 Then

                    iG = iG + 2
                    iR = iG
                    xWSG = xWB.Sheets("Grünland_B")
                    ' Without BUwerte, all three class columns get "(C)". With BUwerte, the P and
                    ' K class names are read directly, while Mg is written only when it is set.
                    If Schlag.BUwerte IsNot Nothing Then
                        xWSG.Range("L" & iR) = Schlag.BUwerte.PKlasseAusgabe.Name
                        xWSG.Range("O" & iR) = Schlag.BUwerte.KKlasseAusgabe.Name
                        If Schlag.BUwerte?.MgKlasseAusgabe IsNot Nothing Then
                            xWSG.Range("R" & iR) = Schlag.BUwerte.MgKlasseAusgabe.Name
                        End If
                    Else
                        xWSG.Range("L" & iR) = "(C)"
                        xWSG.Range("O" & iR) = "(C)"
                        xWSG.Range("R" & iR) = "(C)"
                    End If
                    ' N comes from AktuelleRechnung, while P, K and Mg come from DuengeInfo. Each
                    ' value is written only when the matching AktuelleRechnung value is not
                    ' Nothing; otherwise the cell keeps its template content.
                    If Schlag.AktuelleRechnung IsNot Nothing Then

                        If Schlag.AktuelleRechnung.NBedarf IsNot Nothing Then
                            xWSG.Range("J" & iR) = Schlag.AktuelleRechnung.NBedarf
                        End If
                        If Schlag.AktuelleRechnung.PBedarf IsNot Nothing Then
                            xWSG.Range("K" & iR) = Schlag.DuengeInfo.PBedarf
                        End If
                        If Schlag.AktuelleRechnung.KBedarf IsNot Nothing Then
                            xWSG.Range("N" & iR) = Schlag.DuengeInfo.KBedarf
                        End If
                        If Schlag.AktuelleRechnung.MgBedarf IsNot Nothing Then
                            xWSG.Range("Q" & iR) = Schlag.DuengeInfo.MgBedarf
                        End If
                    End If

                    ' DAus fills the same row on "Grünland_V", so the "_B" and "_V" rows stay
                    ' aligned.
                    DAus(Schlag, Nothing, "G", iR)

                    ' The first row holds number, name and yield; the second row holds main crop
                    ' name and area.
                    xWSG.Range("B" & iR) = Schlag.SchlagNr
                    xWSG.Range("C" & iR) = Schlag.Name
                    xWSG.Range("C" & iR + 1) = Schlag.Hauptkultur.Name
                    xWSG.Range("D" & iR) = Schlag.Ertrag
                    xWSG.Range("E" & iR + 1) = Schlag.Flaeche

                Else
                    ' A field planted in sets gets one block per Satz, all sharing the field's
                    ' number and soil classes. An empty SatzListe produces no block at all for
                    ' that field.
                    If Schlag.Satzanbau AndAlso Schlag.SatzListe IsNot Nothing Then
                        For Each Satz In Schlag.SatzListe
                            iA = iA + 2
                            iR = iA
                            xWSG = xWB.Sheets("Acker_B")
                            If Schlag.BUwerte IsNot Nothing Then
                                xWSG.Range("T" & iR) = Schlag.BUwerte.PKlasseAusgabe.Name
                                xWSG.Range("X" & iR) = Schlag.BUwerte.KKlasseAusgabe.Name
                                If Schlag.BUwerte?.MgKlasseAusgabe IsNot Nothing Then
                                    xWSG.Range("AC" & iR) = Schlag.BUwerte.MgKlasseAusgabe.Name
                                End If
                            Else
                                xWSG.Range("T" & iR) = "(C)"
                                xWSG.Range("X" & iR) = "(C)"
                                xWSG.Range("AC" & iR) = "(C)"
                            End If

                            ' The planting's own calculation is preferred; the field's calculation
                            ' is used only when the planting has none.
                            If Satz.AktuelleRechnung IsNot Nothing Then

                                If Satz.AktuelleRechnung.NBedarf IsNot Nothing Then
                                    xWSG.Range("R" & iR) = Satz.AktuelleRechnung.NBedarf
                                End If
                                If Satz.AktuelleRechnung.PBedarf IsNot Nothing Then
                                    xWSG.Range("S" & iR) = Satz.DuengeInfo.PBedarf
                                End If
                                If Satz.AktuelleRechnung.KBedarf IsNot Nothing Then
                                    xWSG.Range("W" & iR) = Satz.DuengeInfo.KBedarf
                                End If
                                If Satz.AktuelleRechnung.MgBedarf IsNot Nothing Then
                                    xWSG.Range("AB" & iR) = Satz.DuengeInfo.MgBedarf
                                End If

                            ElseIf Schlag.AktuelleRechnung IsNot Nothing Then

                                If Schlag.AktuelleRechnung.NBedarf IsNot Nothing Then
                                    xWSG.Range("R" & iR) = Schlag.AktuelleRechnung.NBedarf
                                End If
                                If Schlag.AktuelleRechnung.PBedarf IsNot Nothing Then
                                    xWSG.Range("S" & iR) = Schlag.DuengeInfo.PBedarf
                                End If
                                If Schlag.AktuelleRechnung.KBedarf IsNot Nothing Then
                                    xWSG.Range("W" & iR) = Schlag.DuengeInfo.KBedarf
                                End If
                                If Schlag.AktuelleRechnung.MgBedarf IsNot Nothing Then
                                    xWSG.Range("AB" & iR) = Schlag.DuengeInfo.MgBedarf
                                End If
                            End If


                            xWSG.Range("B" & iR) = Schlag.SchlagNr
                            If Satz IsNot Nothing Then
                                xWSG.Range("C" & iR) = Satz.Name
                                xWSG.Range("C" & iR + 1) = Satz.Kultur.Name
                                ' A yield of 0 or less falls back to the yield stored on the
                                ' planting's crop.
                                If Satz.Ertrag > 0 Then
                                    xWSG.Range("D" & iR) = Satz.Ertrag
                                Else
                                    xWSG.Range("D" & iR) = Satz.Kultur.Ertrag
                                End If

                                If Schlag.Hauptkultur.Dauerkultur = True Then
                                    xWSA.Range("D" & iR + 1) = "Sorte"
                                Else
                                    xWSA.Range("D" & iR + 1) = "Satz"
                                End If

                                xWSG.Range("E" & iR + 1) = Satz.Flaeche
                                ' The KW value goes into the second row of column B, under the
                                ' field number.
                                If Satz.KW IsNot Nothing Then xWSG.Range("B" & iR + 1) = Satz.KW
                            End If

                            ' Passing Satz makes DAus read the planting's figures instead of the
                            ' field's.
                            DAus(Schlag, Satz, "A", iR)
                        Next
                    Else
                        ' A field not planted in sets, or one without a list, gets a single block
                        ' with the same column layout as a planting block.
                        iA = iA + 2
                        iR = iA
                        xWSG = xWB.Sheets("Acker_B")
                        If Schlag.BUwerte IsNot Nothing Then
                            xWSG.Range("T" & iR) = Schlag.BUwerte.PKlasseAusgabe.Name
                            xWSG.Range("X" & iR) = Schlag.BUwerte.KKlasseAusgabe.Name
                            If Schlag.BUwerte?.MgKlasseAusgabe IsNot Nothing Then
                                xWSG.Range("AC" & iR) = Schlag.BUwerte.MgKlasseAusgabe.Name
                            End If
                        Else
                            xWSG.Range("T" & iR) = "(C)"
                            xWSG.Range("X" & iR) = "(C)"
                            xWSG.Range("AC" & iR) = "(C)"
                        End If

                        If Schlag.AktuelleRechnung IsNot Nothing Then

                            If Schlag.AktuelleRechnung.NBedarf IsNot Nothing Then
                                xWSG.Range("R" & iR) = Schlag.AktuelleRechnung.NBedarf
                            End If
                            If Schlag.AktuelleRechnung.PBedarf IsNot Nothing Then
                                xWSG.Range("S" & iR) = Schlag.DuengeInfo.PBedarf
                            End If
                            If Schlag.AktuelleRechnung.KBedarf IsNot Nothing Then
                                xWSG.Range("W" & iR) = Schlag.DuengeInfo.KBedarf
                            End If
                            If Schlag.AktuelleRechnung.MgBedarf IsNot Nothing Then
                                xWSG.Range("AB" & iR) = Schlag.DuengeInfo.MgBedarf
                            End If
                        End If

                        xWSG.Range("B" & iR) = Schlag.SchlagNr
                        xWSG.Range("C" & iR) = Schlag.Name
                        xWSG.Range("C" & iR + 1) = Schlag.Hauptkultur.Name
                        xWSG.Range("D" & iR) = Schlag.Ertrag
                        xWSG.Range("E" & iR + 1) = Schlag.Flaeche

                        DAus(Schlag, Nothing, "A", iR)
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        ' Hides the rows below the last written block on each sheet, using the final counters.
        Me.Protect(Me.xWB, iA, iG)

    End Sub

    ''' <summary>
    ''' GA "G" selects "Grünland_V", and any other value selects "Acker_V". The figures come from
    ''' GetDungInfos(1) of the Satz when one is given, otherwise from the Schlag.
    ''' </summary>
    Private Sub DAus(Schlag As Datenmodel.GrundDaten.Schlaege.Schlag, Satz As Datenmodel.GrundDaten.Saetze.Satz, GA As String, i As Integer)

        Dim xWS As Object

        If GA = "G" Then

            xWS = xWB.Sheets("Grünland_V")
        Else

            xWS = xWB.Sheets("Acker_V")
        End If

        Dim DI As Datenmodel.GrundDaten.DuengeInformationen

        If Satz Is Nothing Then
            DI = Schlag.GetDungInfos(1)
        Else
            DI = Satz.GetDungInfos(1)
        End If

        ' Columns J to N add the Wd and Weide parts of each nutrient, while columns O to R take
        ' the Md values unchanged.
        xWS.Range("J" & i) = DI.WdNges + DI.WeideNges
        xWS.Range("K" & i) = DI.WdNver + DI.WeideNver

        xWS.Range("L" & i) = DI.WdP + DI.WeideP
        xWS.Range("M" & i) = DI.WdK + DI.WeideK
        xWS.Range("N" & i) = DI.WdMg + DI.WeideMg

        xWS.Range("O" & i) = DI.MdNwirk
        xWS.Range("P" & i) = DI.MdP
        xWS.Range("Q" & i) = DI.MdK
        xWS.Range("R" & i) = DI.MdMg

    End Sub

    ''' <summary>
    ''' Mirrors DAus for the "_P" sheets, columns N to R, always using the field's GetDungInfos(2).
    ''' It calls GetDungInfos(2) once per term, ten times per row.
    ''' </summary>
    Private Sub DPlan(Schlag As Datenmodel.GrundDaten.Schlaege.Schlag, GA As String, i As Integer)

        Dim xWS As Object

        If GA = "G" Then

            xWS = xWB.Sheets("Grünland_P")
        Else

            xWS = xWB.Sheets("Acker_P")
        End If


        xWS.Range("N" & i) = Schlag.GetDungInfos(2).WdNges + Schlag.GetDungInfos(2).WeideNges
        xWS.Range("O" & i) = Schlag.GetDungInfos(2).WdNver + Schlag.GetDungInfos(2).WeideNver

        xWS.Range("P" & i) = Schlag.GetDungInfos(2).WdP + Schlag.GetDungInfos(2).WeideP
        xWS.Range("Q" & i) = Schlag.GetDungInfos(2).WdK + Schlag.GetDungInfos(2).WeideK
        xWS.Range("R" & i) = Schlag.GetDungInfos(2).WdMg + Schlag.GetDungInfos(2).WeideMg

    End Sub

    ''' <summary>
    ''' On each of the six sheets, hides the rows from counter + 2 through row 1010. Odd positions
    ''' are the Acker sheets and take iA; even positions are the Grünland sheets and take iG. For
    ''' example, iA = 14 hides arable rows 16 to 1010, keeping row 15, the second row of the last
    ''' block. With no grassland blocks, iG = 8 hides grassland rows from 10 onward.
    ''' </summary>
    Private Sub Protect(WB As Object, iA As Integer, iG As Integer)
        Dim Blatt As String = ""

        For i = 1 To 6

            Select Case i
                Case 1 : Blatt = "Acker_B"
                Case 2 : Blatt = "Grünland_B"
                Case 3 : Blatt = "Acker_P"
                Case 4 : Blatt = "Grünland_P"
                Case 5 : Blatt = "Acker_V"
                Case 6 : Blatt = "Grünland_V"
            End Select

            With WB.Sheets(Blatt)
                If i Mod 2 = 1 Then
                    .Range("A" & iA + 2 & ":A1010").EntireRow.Hidden = True
                Else
                    .Range("A" & iG + 2 & ":A1010").EntireRow.Hidden = True
                End If

            End With
        Next
    End Sub
    ''' <summary>
    ''' Passes the same fixed password string to the Unprotect method of each of the six sheets
    ''' before any cell is written.
    ''' </summary>
    Private Sub Unprotect(WB As Object)
        Dim Blatt As String = ""

        For i = 1 To 6

            Select Case i
                Case 1 : Blatt = "Acker_B"
                Case 2 : Blatt = "Grünland_B"
                Case 3 : Blatt = "Acker_P"
                Case 4 : Blatt = "Grünland_P"
                Case 5 : Blatt = "Acker_V"
                Case 6 : Blatt = "Grünland_V"
            End Select

            With WB.Sheets(Blatt)
                .Unprotect("1#234#5678#90YX#CVBN#MLKJ#UZTR#EWQA#SDFT&$)K*H&CN*%YM!$*%&()=üpo*iuztrew*qas*dfghj*klöä##*#mnbvc*xyhjkztxcs438jklgtr=)(&%$!")
            End With
        Next
    End Sub
End Class
End Namespace
