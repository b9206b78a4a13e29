' Fills late-bound Excel worksheets with data for the current year and current farm. GemueseAnbau
' gathers the displayed vegetable fields and groups their plantings by crop in a dictionary. It
' then writes each crop as a header row, one row per field or planting, and a row with a SUM
' formula. GemueseFruchtfolge writes one row per field, sorted by field number, and follows each
' field's predecessor chain back two years to fill in the earlier crops. Each constructor does all
' of the writing, so creating an object fills the sheet.
Imports System.ComponentModel
Imports System.Windows.Data
Imports Datenmodel

Namespace ExportExcel

    Class GemueseAnbau
        Inherits ViewModelMaster

        ''' <summary>
        ''' Keyed by crop object, so plantings of one crop on different fields collect in a single
        ''' KulturUmfang. Its order is insertion order, which is why the values are sorted before
        ''' writing.
        ''' </summary>
        Private Kulturliste As New Dictionary(Of Datenmodel.GrundDaten.Kulturen.Kultur, KulturUmfang)

        Sub New(xWS As Object)

            ' Only fields whose main crop is in category key G are taken. Their plantings are
            ' grouped by each planting's own crop, which can differ from the main crop.
            Dim SList = From S As Datenmodel.GrundDaten.Schlaege.Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Erntejahr = DModell.AktuellesJahr AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Anzeigen AndAlso S.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "G"


            For Each Sch In SList.ToList

                ' A field without a planting list is counted once under its main crop.
                If Sch.SatzListe Is Nothing Then AddAnbau(Sch.Hauptkultur, Sch, Nothing) : Continue For

                For Each Satz In Sch.SatzListe

                    AddAnbau(Satz.Kultur, Sch, Satz)

                Next

            Next

            Dim KulturSortList As New ListCollectionView(Kulturliste.Values.ToList)
            KulturSortList.SortDescriptions.Add(New SortDescription("Kultur.Name", System.ComponentModel.ListSortDirection.Ascending))

            ' Output starts at row 5.
            Dim RowCount As Integer = 4

            For Each KA As KulturUmfang In KulturSortList
                RowCount += 1
                xWS.range("B" & RowCount).Value = KA.Kultur.Name
                Dim StartRow As Integer = RowCount
                For Each SA In KA.AnbauListe
                    RowCount += 1
                    xWS.range("C" & RowCount).Value = SA.Schlag.Name
                    xWS.range("D" & RowCount).Value = SA.Schlag.Flaeche
                    If Not SA.Satz Is Nothing Then
                        xWS.range("E" & RowCount).Value = SA.Satz.Name
                        xWS.range("F" & RowCount).Value = SA.Satz.KW
                    End If
                    xWS.range("H" & RowCount).Value = SA.Anbaufläche
                Next
                RowCount += 1
                ' The range starts at the crop's header row, whose H cell stays empty. Example: a
                ' header at row 5 with details at rows 6 and 7 puts =SUM(H5:H7) into I8, and the
                ' next crop starts at row 9.
                xWS.Range("I" & RowCount) = "=SUM(H" & StartRow & ":H" & RowCount - 1 & ")"
            Next


        End Sub

        ''' <summary>
        ''' Finds or creates the group for the crop and appends one detail. Satz is Nothing when the
        ''' whole field counts as one planting.
        ''' </summary>
        Private Sub AddAnbau(Kultur As Datenmodel.GrundDaten.Kulturen.Kultur, Schlag As Datenmodel.GrundDaten.Schlaege.Schlag, Satz As Datenmodel.GrundDaten.Saetze.Satz)

            Dim KA As KulturUmfang
            If Not Kulturliste.ContainsKey(Kultur) Then
                KA = New KulturUmfang With {.Kultur = Kultur}
                Kulturliste.Add(KA.Kultur, KA)
            Else
                KA = Kulturliste.Item(Kultur)
            End If

            With KA.AnbauListe

                .Add(New KulturAnbauDetail With {.Schlag = Schlag, .Satz = Satz})

            End With

        End Sub

        Class KulturUmfang
            Property Kultur As Datenmodel.GrundDaten.Kulturen.Kultur
            Property AnbauListe As New List(Of KulturAnbauDetail)
        End Class
        Class KulturAnbauDetail
            Property Schlag As Datenmodel.GrundDaten.Schlaege.Schlag
            Property Satz As Datenmodel.GrundDaten.Saetze.Satz

            ''' <summary>
            ''' Area summed in column H: the planting's own area, or the full field area when there
            ''' is no planting.
            ''' </summary>
            ReadOnly Property Anbaufläche As Double
                Get
                    If Satz Is Nothing Then Return Schlag.Flaeche
                    Return Satz.Flaeche
                End Get
            End Property

        End Class
    End Class
    ''' <summary>
    ''' Writes one crop rotation row per field, with the current crop and the crops of the two years
    ''' before.
    ''' </summary>
    Class GemueseFruchtfolge
        Inherits ViewModelMaster

        Private Class FruchtFolge
            Property SListe As New List(Of Datenmodel.GrundDaten.Schlaege.Schlag)
        End Class

        Sub New(xWS As Object)

            xWS.range("B2").Value = DModell.AktuellerBetrieb.Name
            ' Row 7 holds the year headers, and field rows begin two rows below it, at row 9.
            Dim rowCount As Integer = 7
            Dim AktJahr As Integer = DModell.AktuellesJahr
            xWS.range("J" & rowCount).Value = AktJahr
            xWS.range("H" & rowCount).Value = AktJahr - 1
            xWS.range("E" & rowCount).Value = AktJahr - 2

            Dim SList = From S As Datenmodel.GrundDaten.Schlaege.Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values _
                Where S.Erntejahr = DModell.AktuellesJahr AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Anzeigen _
                AndAlso S.NutzNummer = 0

            Dim DetailListe As New ListCollectionView(SList.ToList)
            DetailListe.SortDescriptions.Add(New SortDescription("SchlagNr", System.ComponentModel.ListSortDirection.Ascending))

            rowCount += 2

            For Each sla As Datenmodel.GrundDaten.Schlaege.Schlag In DetailListe

                Dim fr As New FruchtFolge
                Dim s As Datenmodel.GrundDaten.Schlaege.Schlag = sla
                ' Walks back through predecessor fields until one is missing or a field from
                ' before two years ago has been reached. That older field is not added.
                While (s.Erntejahr > AktJahr - 3)
                    s = s.Vorschlag
                    If Not s Is Nothing AndAlso s.Erntejahr > AktJahr - 3 Then
                        fr.SListe.Add(s)
                    Else
                        Exit While
                    End If
                End While
                Dim c1 As Integer = 0
                Dim C2 As Integer = 0
                xWS.range("A" & rowCount).Value = sla.SchlagNr
                xWS.range("B" & rowCount).Value = sla.Name
                xWS.range("C" & rowCount).Value = sla.Flaeche
                ' The current main crop goes to column J unless its AltId is 219, in which case J
                ' stays empty.
                If sla.Hauptkultur.AltId <> 219 Then
                    xWS.range("J" & rowCount).Value = sla.Hauptkultur.Name
                End If

                ' The chain was collected newest first, so walking it backwards fills the columns
                ' oldest first. Fields from two years ago go to D, E, then F. All other collected
                ' fields go to G, H, then I. A fourth or later field in a group overwrites F or I.
                For s1 As Integer = fr.SListe.Count - 1 To 0 Step -1
                    Dim vs = fr.SListe(s1)
                    If vs.Erntejahr = AktJahr - 2 Then
                        C2 += 1
                        If C2 = 1 Then
                            xWS.range("D" & rowCount).Value = vs.Hauptkultur.Name
                        ElseIf C2 = 2 Then
                            xWS.range("E" & rowCount).Value = vs.Hauptkultur.Name
                        Else

                            xWS.range("F" & rowCount).Value = vs.Hauptkultur.Name
                        End If
                    Else
                        c1 += 1
                        If c1 = 1 Then
                            xWS.range("G" & rowCount).Value = vs.Hauptkultur.Name
                        ElseIf c1 = 2 Then
                            xWS.range("H" & rowCount).Value = vs.Hauptkultur.Name
                        Else

                            xWS.range("I" & rowCount).Value = vs.Hauptkultur.Name
                        End If
                    End If

                Next
                ' If no predecessor field from two years ago was found, the field's own
                ' VorVorkultur is written instead. Likewise, Vorkultur fills G when no other
                ' predecessor was found.
                If C2 = 0 Then
                    xWS.range("D" & rowCount).Value = sla.VorVorkultur.Name
                End If
                If c1 = 0 Then
                    xWS.range("G" & rowCount).Value = sla.Vorkultur.Name
                End If

                rowCount += 1

            Next

        End Sub

    End Class
End Namespace
