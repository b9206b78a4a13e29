' Reads a semicolon-separated soil sample file into soil sample records, fills in missing values,
' and saves the records as database queries. Verarbeiten passes the header row to the abstract
' HeaderAnalyse, which runs before any data row is read; the Spalte column index fields that
' ZeileAuswerten reads stay -1 unless a derived class sets them. When no date column is set, a
' dialog bound to this object asks for one, and that date is used for every row. Each data row
' becomes one BUWert in ProbenListe. Show lets the user check the results, and Speichern collects
' each sample's queries and sends them in one call.
Imports System.ComponentModel
Imports ImExport.Export.Labore
Imports Datenmodel
Imports Datenmodel.DatenElemetMaster.InportFräfagen

Namespace Bodenproben

    Public MustInherit Class BodenprobenMaster
        Inherits ViewModelMaster
        Implements IBodenProbenErgebnis, IDataErrorInfo

        ''' <summary>
        ''' Filled by ZeileAuswerten with one entry per data row and read by Speichern. Nothing here
        ''' clears it between files.
        ''' </summary>
        Public ReadOnly Property ProbenListe As New List(Of Datenmodel.GrundDaten.BodenProben.BUWert)
        Public Property BUZoListe As New ObjectModel.ObservableCollection(Of Datenmodel.GrundDaten.BodenuntersuchungsZuordnungen.BUZuodnung)

        Public Property NminProben As New ObjectModel.ObservableCollection(Of Datenmodel.Buchen.BuchungsZuordnung)

        Public Property Datum As Date?

        ''' <summary>
        ''' Called once with the first row of the file, before any data row, so the column indexes
        ''' are fixed before ZeileAuswerten runs.
        ''' </summary>
        Public MustOverride Sub HeaderAnalyse(Headers() As String)

        ''' <summary>
        ''' Gathers the queries of every sample so DModell.Query receives them all in a single call.
        ''' </summary>
        Protected Friend Querys As New List(Of Datenmodel.Datenbank.Query)

        Public Overridable Sub Verarbeiten(Datei As String, Labor As Integer)
            ' Encoding.Default means the file is decoded with the system's default code page
            ' rather than read as UTF-8.
            Using parser As New FileIO.TextFieldParser(Datei, System.Text.Encoding.Default)
                ' With quoted fields enabled, a semicolon inside quotes does not split a cell.
                parser.HasFieldsEnclosedInQuotes = True
                parser.SetDelimiters(";")
                HeaderAnalyse(parser.ReadFields)
                ' The date is asked for once per file, before any row is read. If the dialog is
                ' cancelled, the method returns and no row of this file reaches ProbenListe.
                If SpalteDatum = -1 Then
                    If DatumErfragen() = False Then
                        Return
                    End If
                    ' ZeileAuswerten reads ProbenDatum, not Datum, for rows without a date column.
                    ProbenDatum = Me.Datum
                End If
                While Not parser.EndOfData
                    ZeileAuswerten(parser.ReadFields)
                End While
            End Using


        End Sub

        ''' <summary>
        ''' Asks for the sampling date of a file without a date column; False when cancelled.
        ''' </summary>
        Protected Function DatumErfragen() As Boolean
            ' The dialog's DataContext is this object, so its bindings go through Datum, the
            ' IDataErrorInfo indexer and DatenOK.
            Dim DatumOK As New fwpDatumBodenprobe With {.DataContext = Me}
            Return DatumOK.ShowDialog <> False
        End Function

        ''' <summary>
        ''' Set only as a side effect of the indexer being asked about "Datum". It stays False until
        ''' then.
        ''' </summary>
        Private bDatum As Boolean


        ''' <summary>
        ''' Only "Datum" is validated. It returns a message while no date is chosen and an empty
        ''' string otherwise; every other column name gets an empty string.
        ''' </summary>
        Default Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
            Get
                Dim ReturnValue As String = ""
                Select Case columnName
                    Case "Datum"
                        If Me.Datum Is Nothing Then
                            ReturnValue = "Datum wählen"
                            bDatum = False
                        Else
                            bDatum = True
                        End If
                End Select
                ' Raised on every validation query, so anything bound to DatenOK re-reads the flag
                ' that was just updated.
                OnPropertyChanged("DatenOK")
                Return ReturnValue
            End Get

        End Property

        Public ReadOnly Property DatenOK As Boolean
            Get
                Return bDatum
            End Get

        End Property

        Friend Overridable Sub Speichern()
            For Each BU In ProbenListe
                Querys.AddRange(BU.Speichern(False, True, Nothing))
            Next
            DModell.Query(Querys, False, False)
        End Sub
        Private Sub IBodenProbenErgebnis_Speichern() Implements IBodenProbenErgebnis.Speichern
            Speichern()
        End Sub
        ''' <summary>
        ''' Shows the recognised results for checking; True when the user takes them.
        ''' </summary>
        Private Function IBodenProbenErgebnis_Show() As Boolean Implements IBodenProbenErgebnis.Show
            Dim F As New fwpProbenImport With {.DataContext = Me}
            Return F.ShowDialog = True
        End Function
        Public Property ProbenDatum As Date?

        ''' <summary>
        ''' Always empty: no object-level error is reported, only the per-property one from the
        ''' indexer.
        ''' </summary>
        Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
            Get
                Return ""
            End Get
        End Property

#Region "Spalten"
        ''' <summary>
        ''' Each field is a zero-based index into the row's cells, with -1 meaning the file has no
        ''' such column.
        ''' </summary>
        Protected Friend SpalteName As Integer = -1
        Protected Friend SpalteDatum As Integer = -1
        Protected Friend SpalteNummer As Integer = -1
        Protected Friend SpaltePGehalt As Integer = -1
        Protected Friend SpalteP2O5Gehalt As Integer = -1
        Protected Friend SpaltePKlasse As Integer = -1
        Protected Friend SpalteKGehalt As Integer = -1
        Protected Friend SpalteK2OGehalt As Integer = -1
        Protected Friend SpalteKKlasse As Integer = -1
        Protected Friend SpalteMgGehalt As Integer = -1
        Protected Friend SpalteMgKlasse As Integer = -1
        Protected Friend SpaltepHWert As Integer = -1
        Protected Friend SpalteCaKlasse As Integer = -1
        Protected Friend SpalteKalkbedarf As Integer = -1
        Protected Friend SpalteHumusKlasse As Integer = -1
        Protected Friend SpalteHumusGehalt As Integer = -1
        Protected Friend SpalteTon As Integer = -1
        Protected Friend SpalteBodenart As Integer = -1
        Protected Friend SpalteNutztyp As Integer = -1
        Protected Friend SpalteBodenKlasse As Integer = -1
        ''' <summary>
        ''' These counters number rows that lack a number or name column. They are never reset, so a
        ''' second file read by the same instance continues the count. For example, the third row
        ''' gets ProbenNr 3 and Name "Probe 3".
        ''' </summary>
        Private ZeilenZähler As Integer
        Private ZeilenZähler2 As Integer

#End Region

        ''' <summary>
        ''' When True, every cell passes through Trimmen before any column is read.
        ''' </summary>
        Protected Friend ZellenTrimmen As Boolean
        Public Overridable Sub ZeileAuswerten(Values() As String)
            Dim PR As Datenmodel.GrundDaten.BodenProben.BUWert
            If ZellenTrimmen Then
                For i As Integer = 0 To Values.Length - 1
                    Values(i) = Trimmen(Values(i))
                Next
            End If


            PR = New Datenmodel.GrundDaten.BodenProben.BUWert(DModell.Grunddaten.BodenProben)
            If Me.SpalteNummer > -1 Then
                PR.ProbenNr = Values(SpalteNummer)
            Else
                ZeilenZähler += 1
                PR.ProbenNr = ZeilenZähler
            End If
            If Me.SpalteName > -1 Then
                PR.Name = Values(SpalteName)
            Else
                ZeilenZähler2 += 1
                PR.Name = "Probe " & ZeilenZähler2
            End If
            If Me.SpalteDatum > -1 Then
                ' CDate parses with the current culture. A cell it cannot read throws, and with no
                ' handler here the rest of the file is not processed.
                PR.Datum = CDate(Values(SpalteDatum))
            Else
                ' This needs ProbenDatum to be set, as Verarbeiten does; otherwise .Value throws
                ' on an empty Date?.
                PR.Datum = ProbenDatum.Value
            End If
            ' The soil type comes first: the content classes below are derived for its soil group.
            If Me.SpalteBodenart > -1 Then
                ' The cell may hold either a numeric code or the abbreviation itself; both map to
                ' the same master data element.
                Select Case Values(SpalteBodenart)
                    Case "1", "S"
                        PR.Bodenart = DModell.Stammdaten.Bodenart.GetElement("S")
                    Case "2", "l`S"
                        PR.Bodenart = DModell.Stammdaten.Bodenart.GetElement("l`S")
                    Case "3", "lS"
                        PR.Bodenart = DModell.Stammdaten.Bodenart.GetElement("lS")
                    Case "4", "sL"
                        PR.Bodenart = DModell.Stammdaten.Bodenart.GetElement("sL")
                    Case "5", "uL"
                        PR.Bodenart = DModell.Stammdaten.Bodenart.GetElement("uL")
                    Case "6", "tL"
                        PR.Bodenart = DModell.Stammdaten.Bodenart.GetElement("tL")
                    Case "7", "lT"
                        PR.Bodenart = DModell.Stammdaten.Bodenart.GetElement("lT")
                    Case "8", "T"
                        PR.Bodenart = DModell.Stammdaten.Bodenart.GetElement("T")
                    Case "0", "Mo" ' Moor, Anmoor, nicht Sand!!!!!!
                        PR.Bodenart = DModell.Stammdaten.Bodenart.GetElement("Mo")
                    ' An unrecognised soil type falls back on the soil class column, and then on
                    ' "sL" when that column is absent too.
                    Case Else
                        If Me.SpalteBodenKlasse > -1 Then
                            Select Case Values(SpalteBodenKlasse)
                                Case "l", "L", 1, "leicht"
                                    PR.Bodenart = DModell.Stammdaten.Bodenart.GetElement("S")
                                Case "m", "M", 2, "mittel"
                                    PR.Bodenart = DModell.Stammdaten.Bodenart.GetElement("sL")
                                Case "s", "S", 3, "schwer"
                                    PR.Bodenart = DModell.Stammdaten.Bodenart.GetElement("lT")
                            End Select
                        Else
                            PR.Bodenart = DModell.Stammdaten.Bodenart.GetElement("sL")
                        End If

                End Select
            ElseIf Me.SpalteBodenKlasse > -1 Then
                Select Case Values(SpalteBodenKlasse)
                    Case "l", "L", 1
                        PR.Bodenart = DModell.Stammdaten.Bodenart.GetElement("S")
                    Case "m", "M", 2
                        PR.Bodenart = DModell.Stammdaten.Bodenart.GetElement("sL")
                    Case "s", "S", 3
                        PR.Bodenart = DModell.Stammdaten.Bodenart.GetElement("lT")
                End Select
            Else
                PR.Bodenart = DModell.Stammdaten.Bodenart.GetElement("sL")
            End If
            ' Each humus class maps to a fixed humus value. Class "3"/"H" also replaces any soil
            ' type set above with "Mo".
            If Me.SpalteHumusKlasse > -1 Then
                Select Case Values(SpalteHumusKlasse)
                    Case "0", "(h)"
                        PR.Humus = 2
                    Case "1", "h"
                        PR.Humus = 6
                    Case "5", "sh"
                        PR.Humus = 12
                    Case "2", "a"
                        PR.Humus = 22
                    Case "3", "H"
                        PR.Humus = 65
                        PR.Bodenart = DModell.Stammdaten.Bodenart.GetElement("Mo")
                End Select
            End If
            ' A direct P2O5 column wins. Otherwise an elemental P value is multiplied by 2.2914,
            ' the P-to-P2O5 conversion; for example, P 10 gives P2O5 22.914.
            If Me.SpalteP2O5Gehalt > -1 Then
                PR.P2O5Gehalt = CDbl(Values(SpalteP2O5Gehalt))
            ElseIf Me.SpaltePGehalt > -1 Then
                PR.P2O5Gehalt = CDbl(Values(SpaltePGehalt)) * 2.2914
            End If
            If Me.SpaltePKlasse > -1 Then
                ' A class given in the file is looked up as it stands. Otherwise the class comes
                ' from Gehaltsklassen using the content and the soil group chosen above.
                PR.PKlasse = DModell.Stammdaten.PKlasse.GetElement(Values(SpaltePKlasse))
            ElseIf PR.Bodenart IsNot Nothing Then
                ' A class cell matching none of the cases above leaves no soil type, and then no
                ' class is derived.
                PR.PKlasse = DModell.Stammdaten.KKlasse.GetElement(Gehaltsklassen(PR.P2O5Gehalt, NährstoffElement.P, PR.Bodenart.Bodenartgruppe))
            End If
            If Me.SpalteK2OGehalt > -1 Then
                PR.K2OGehalt = CDbl(Values(SpalteK2OGehalt))
            ElseIf Me.SpalteKGehalt > -1 Then
                PR.KGehalt = CDbl(Values(SpalteKGehalt))
            End If
            ' Same pattern as the P class: a class from the file is used directly, otherwise one
            ' is derived from K2OGehalt and the soil group.
            If Me.SpalteKKlasse > -1 Then
                PR.KKlasse = DModell.Stammdaten.KKlasse.GetElement(Values(SpalteKKlasse))
            ElseIf PR.Bodenart IsNot Nothing Then
                PR.KKlasse = DModell.Stammdaten.KKlasse.GetElement(Gehaltsklassen(PR.K2OGehalt, NährstoffElement.K, PR.Bodenart.Bodenartgruppe))
            End If
            If Me.SpalteMgGehalt > -1 Then
                PR.MgGehalt = CDbl(Values(SpalteMgGehalt))
            End If
            ' A file class is used directly, otherwise one is derived from MgGehalt; without an Mg
            ' content column, MgGehalt keeps whatever value BUWert starts with.
            If Me.SpalteMgKlasse > -1 Then
                PR.MgKlasse = DModell.Stammdaten.MgKlasse.GetElement(Values(SpalteMgKlasse))
            ElseIf PR.Bodenart IsNot Nothing Then
                PR.MgKlasse = DModell.Stammdaten.KKlasse.GetElement(Gehaltsklassen(PR.MgGehalt, NährstoffElement.Mg, PR.Bodenart.Bodenartgruppe))
            End If
            If Me.SpaltepHWert > -1 Then
                PR.pHWert = CDbl(Values(SpaltepHWert))
            End If

            If Me.SpalteCaKlasse > -1 Then
                PR.CaKlasse = DModell.Stammdaten.CaKlasse.GetElement(Values(SpalteCaKlasse))
            End If
            If Me.SpalteKalkbedarf > -1 Then
                PR.KalkBedarf = CInt(Values(SpalteKalkbedarf))
            End If
            ' Every sample starts as element 1. With a use-type column, any cell other than "A" or
            ' "acker" (any case), including an empty cell, switches it to element 2.
            PR.NutzTyp = DModell.Stammdaten.NutzTyp.GetElement(1)
            If Me.SpalteNutztyp > -1 Then
                If Not (Values(SpalteNutztyp) = "A" Or
                Values(SpalteNutztyp).ToLower = "acker") Then
                    PR.NutzTyp = DModell.Stammdaten.NutzTyp.GetElement(2)
                End If
            End If

            ProbenListe.Add(PR)

        End Sub

        ''' <summary>
        ''' Selects which threshold Gehaltsklassen compares against: PSchwelle, KSchwelle or
        ''' MgSchwelle.
        ''' </summary>
        Enum NährstoffElement
            P = 1
            K = 2
            Mg = 3
        End Enum

        ''' <summary>
        ''' Takes the levels whose BodenartGruppe is the same instance as the one passed, sorts them
        ''' by Stufe, and returns the first level whose threshold for the nutrient is at least the
        ''' content. For example, with P thresholds 5, 10 and 15, a content of 12 gives the third
        ''' level. If the content is above every threshold, or the group has no levels, the result
        ''' is "F".
        ''' </summary>
        Public Function Gehaltsklassen(Gehalt As Double, Nährstoff As NährstoffElement, Bodenart As Datenmodel.Stammdaten.StammdatenMaster.StammdatenElement) As String
            For Each Stufe In (From B In DModell.Grunddaten.BUSufen.StufenListe.Values Where B.BodenartGruppe Is Bodenart Order By B.Stufe)
                Select Case Nährstoff
                    Case NährstoffElement.P
                        If Gehalt <= Stufe.PSchwelle Then
                            Return Stufe.Stufe
                        End If
                    Case NährstoffElement.K
                        If Gehalt <= Stufe.KSchwelle Then
                            Return Stufe.Stufe
                        End If
                    Case NährstoffElement.Mg
                        If Gehalt <= Stufe.MgSchwelle Then
                            Return Stufe.Stufe
                        End If
                End Select
            Next
            Return "F"
        End Function

        ''' <summary>
        ''' If a double quote appears anywhere in the value, the first and last characters are
        ''' removed, so "\"12\"" becomes "12". This assumes the quotes sit at both ends.
        ''' </summary>
        Function Trimmen(Wert As String) As String
            If Wert.Contains(Chr(34)) Then
                Return Mid(Wert, 2, Wert.Length - 2)
            Else
                Return Wert
            End If
        End Function

    End Class

End Namespace
