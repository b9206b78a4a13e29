' Imports soil sample results from a semicolon-separated text file into new sample records. Laden
' picks the file, DateiAuswerten reads the header into one BuSpalte per field and the remaining
' rows into each column's Werte, and hooks every column's type change to SpaltenTypen.
' SpaltenTypen re-checks the minimum requirements behind DatenOK and builds the soil-type and
' land-use value mappings that the dialog shows. Show opens the mapping dialog with this object as
' DataContext and, on confirmation, ProbenErstellen turns each row into a BUWert in ProbenListe.
' Speichern then saves them all in one query batch.
Imports System.Windows.Forms
Namespace Bodenproben
''' <summary>
''' Implements IDataErrorInfo only to validate the dialog's Datum field; Error is always empty.
''' </summary>
Public Class VmBuUniversal
    Inherits ViewModelMaster
    Implements IBodenProbenErgebnis
    Implements System.ComponentModel.IDataErrorInfo

    ' The mapping dialog (fwpBodenprobeUniversal), held as Object so the class loads where WPF is missing.
    Dim fBUuni As Object


    ''' <summary>
    ''' Collects the save queries of all samples so Speichern can run them in a single DModell.Query
    ''' call.
    ''' </summary>
    Dim BUquery As New List(Of Datenmodel.Datenbank.Query)


    ''' <summary>
    ''' Filled by ProbenErstellen with one sample per data row; it is appended to and never cleared
    ''' here.
    ''' </summary>
    Public ReadOnly Property ProbenListe As New List(Of Datenmodel.GrundDaten.BodenProben.BUWert)

    ''' <summary>
    ''' Path of the file DateiAuswerten reads; set by Laden or directly by the caller.
    ''' </summary>
    Public DateiName As String


    ''' <summary>
    ''' Returns True only when the dialog closes with a True result, and only then are the samples
    ''' built, so ProbenListe stays untouched on cancel.
    ''' </summary>
    Public Function Show() As Boolean Implements IBodenProbenErgebnis.Show
        ' The dialog is created once and reused on later calls; calls on it are late-bound because
        ' the field is typed Object.
        If fBUuni Is Nothing Then fBUuni = New fwpBodenprobeUniversal
        fBUuni.DataContext = Me
        If fBUuni.ShowDialog() Then
            ProbenErstellen()
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds one new sample per data row from the column mapping into ProbenListe.
    ''' </summary>
    Friend Sub ProbenErstellen()
            ' Zeilen is the data-row count from DateiAuswerten, and every column holds exactly one
            ' value per row, so Werte(i) exists for each column; a header plus 3 data lines gives
            ' i = 0, 1 and 2.
            For i = 0 To Zeilen - 1
                Dim NProbe As New Datenmodel.GrundDaten.BodenProben.BUWert(DModell.Grunddaten.BodenProben)
                NProbe.CreateNewId()
                NProbe.Betrieb = DModell.AktuellerBetrieb
                ' Default land-use type, the first list entry; a mapped AGTyp column below can
                ' replace it.
                NProbe.NutzTyp = DModell.Stammdaten.NutzTyp.GetList(0)

                For Each Spalte In Spaltenliste
                    ' Empty cells leave the sample's field at its initial value, which also keeps
                    ' the Substring(0, 1) calls below from running on an empty string.
                    If String.IsNullOrEmpty(Spalte.Werte(i)) Then Continue For

                    Select Case Spalte.AktuelleSpalte.SpaltenTyp
                        Case DBSpalte.ColTyp.Name
                            NProbe.Name = Spalte.Werte(i)
                        Case DBSpalte.ColTyp.Nummer
                            NProbe.ProbenNr = Spalte.Werte(i)
                        Case DBSpalte.ColTyp.Datum
                            Dim tDatum As Date
                            ' Date.TryParse uses the current culture; an unparseable date leaves
                            ' Datum unset so the dialog's date can fill it further down.
                            If Date.TryParse(Spalte.Werte(i), tDatum) Then NProbe.Datum = tDatum
                        Case DBSpalte.ColTyp.PGehalt
                            ' The property is passed ByRef, so Visual Basic copies TryParse's
                            ' result back: an unparseable text stores 0 rather than keeping the
                            ' earlier value. Decimal separators follow the current culture.
                            Double.TryParse(Spalte.Werte(i), NProbe.PGehalt)
                        Case DBSpalte.ColTyp.KGehalt
                            Double.TryParse(Spalte.Werte(i), NProbe.KGehalt)
                        Case DBSpalte.ColTyp.MgGehalt
                            Double.TryParse(Spalte.Werte(i), NProbe.MgGehalt)
                        Case DBSpalte.ColTyp.P2O5Gehalt
                            Double.TryParse(Spalte.Werte(i), NProbe.P2O5Gehalt)
                        Case DBSpalte.ColTyp.K2OGehalt
                            Double.TryParse(Spalte.Werte(i), NProbe.K2OGehalt)
                        Case DBSpalte.ColTyp.Ton
                            Double.TryParse(Spalte.Werte(i), NProbe.Ton)
                        Case DBSpalte.ColTyp.Humus
                            Double.TryParse(Spalte.Werte(i), NProbe.Humus)
                        Case DBSpalte.ColTyp.pHWert
                            Double.TryParse(Spalte.Werte(i), NProbe.pHWert)
                        Case DBSpalte.ColTyp.Kalkbedarf
                            ' Parsed through a local; on failure tKB is 0, so KalkBedarf becomes
                            ' 0.
                            Dim tKB As Double
                            Double.TryParse(Spalte.Werte(i), tKB)
                            NProbe.KalkBedarf = tKB
                        Case DBSpalte.ColTyp.Bodenart
                            ' Matches the raw cell text against the mapping the user edited in the
                            ' dialog; a text without an entry leaves Bodenart unset, which also
                            ' blocks the class derivation below.
                            For Each BM In Bodenarten
                                If BM.ProbenWert = Spalte.Werte(i) Then
                                    NProbe.Bodenart = BM.AktuelleBodenart
                                    Exit For
                                End If
                            Next
                        Case DBSpalte.ColTyp.PKlasse
                            ' Only the first character of the cell is the lookup key, so the cells
                            ' "3a" and "3" both look up "3".
                            NProbe.PKlasse = DModell.Stammdaten.PKlasse.GetElement(Spalte.Werte(i).Substring(0, 1))
                        Case DBSpalte.ColTyp.KKlasse
                            NProbe.KKlasse = DModell.Stammdaten.KKlasse.GetElement(Spalte.Werte(i).Substring(0, 1))
                        Case DBSpalte.ColTyp.MgKlasse
                            NProbe.MgKlasse = DModell.Stammdaten.MgKlasse.GetElement(Spalte.Werte(i).Substring(0, 1))
                        Case DBSpalte.ColTyp.CaKlasse
                            NProbe.CaKlasse = DModell.Stammdaten.CaKlasse.GetElement(Spalte.Werte(i).Substring(0, 1))
                        Case DBSpalte.ColTyp.AGTyp
                            ' Same lookup as for Bodenart, against the land-use mapping; unmatched
                            ' texts keep the default set above.
                            For Each AGM In AckerGLTypen
                                If AGM.ProbenWert = Spalte.Werte(i) Then
                                    NProbe.NutzTyp = AGM.AktuellerAGTyp
                                    Exit For
                                End If
                            Next

                    End Select
                Next

                ' Without a P class in the file, it is derived from P2O5Gehalt only. The stages of
                ' the sample's soil group are checked in ascending Stufe order, and the first
                ' whose PSchwelle is at least the value wins. With thresholds 5, 10 and 20, a
                ' value of 12 gives the stage with 20. A value above every threshold leaves the
                ' class Nothing. Without a Bodenart from the mapping above, no class is derived.
                If NProbe.PKlasse Is Nothing AndAlso NProbe.Bodenart IsNot Nothing Then
                    For Each BStufe In From B In DModell.Grunddaten.BUSufen.StufenListe.Values Where B.BodenartGruppe Is NProbe.Bodenart.Bodenartgruppe Order By B.Stufe
                        If NProbe.P2O5Gehalt <= BStufe.PSchwelle Then
                            NProbe.PKlasse = DModell.Stammdaten.PKlasse.GetElement(BStufe.Stufe)
                            Exit For
                        End If
                    Next

                End If

                ' Same stage search as for P, using K2OGehalt against KSchwelle.
                If NProbe.KKlasse Is Nothing AndAlso NProbe.Bodenart IsNot Nothing Then
                    For Each BStufe In From B In DModell.Grunddaten.BUSufen.StufenListe.Values Where B.BodenartGruppe Is NProbe.Bodenart.Bodenartgruppe Order By B.Stufe
                        If NProbe.K2OGehalt <= BStufe.KSchwelle Then
                            NProbe.KKlasse = DModell.Stammdaten.KKlasse.GetElement(BStufe.Stufe)
                            Exit For
                        End If
                    Next
                End If

                ' Unlike P and K, Mg is derived only for a positive MgGehalt, so an empty, zero or
                ' unparseable value leaves the class unset instead of taking the lowest stage.
                If NProbe.MgKlasse Is Nothing AndAlso NProbe.MgGehalt > 0 AndAlso NProbe.Bodenart IsNot Nothing Then
                    For Each BStufe In From B In DModell.Grunddaten.BUSufen.StufenListe.Values Where B.BodenartGruppe Is NProbe.Bodenart.Bodenartgruppe Order By B.Stufe
                        If NProbe.MgGehalt <= BStufe.MgSchwelle Then
                            NProbe.MgKlasse = DModell.Stammdaten.MgKlasse.GetElement(BStufe.Stufe)
                            Exit For
                        End If
                    Next
                End If

                ' A Date compared with Nothing tests for its default value, so only rows without a
                ' parsed date take the date entered in the dialog.
                If NProbe.Datum = Nothing AndAlso Datum IsNot Nothing Then
                    NProbe.Datum = Datum
                End If


                ProbenListe.Add(NProbe)
            Next
    End Sub

    ''' <summary>
    ''' Each sample contributes its queries, and all of them run together once the loop ends.
    ''' </summary>
    Public Sub Speichern() Implements IBodenProbenErgebnis.Speichern
        For Each probe In ProbenListe
            BUquery.AddRange(probe.Speichern(False, True, Nothing))
        Next

        DModell.Query(BUquery, False, False)

    End Sub


    ''' <summary>
    ''' On cancel DateiName keeps its previous value; reading the file is left to DateiAuswerten.
    ''' </summary>
    Public Sub Laden()
        Dim LadeDialog As New System.Windows.Forms.OpenFileDialog
        LadeDialog.Filter = "CSV-Datei|*.csv|Asc-Datei|*.asc|Alle|*.*"
        If LadeDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            DateiName = LadeDialog.FileName

        End If


    End Sub

    ''' <summary>
    ''' Choices offered to every column in the dialog; each BuSpalte gets this same list.
    ''' </summary>
    Dim DBListe As New List(Of DBSpalte)

    ''' <summary>
    ''' Shared entry every column starts with before the user assigns a type; it is also the first
    ''' item of DBListe.
    ''' </summary>
    Dim ErsteSpalte As New DBSpalte

    Dim AnfName As Mindestanforderung
    Dim AnfDatum As Mindestanforderung
    Dim AnfBodenart As Mindestanforderung
    Dim AnfPGehalt As Mindestanforderung
    Dim AnfKGehalt As Mindestanforderung
    Dim AnfKeineGleich As Mindestanforderung

    ''' <summary>
    ''' P and P2O5 share DBName PGehalt, as K and K2O share KGehalt; they are told apart by
    ''' SpaltenTyp and the IstOxyd or IstReinElement flag. Each call appends to DBListe.
    ''' </summary>
    Public Sub DBListeErstellen()
        DBListe.Add(ErsteSpalte)

        DBListe.Add(New DBSpalte With {.DBName = "Name", .DisplayName = "Name", .SpaltenTyp = DBSpalte.ColTyp.Name})
        DBListe.Add(New DBSpalte With {.DBName = "ProbenNr", .DisplayName = "Probennummer", .SpaltenTyp = DBSpalte.ColTyp.Nummer})
        DBListe.Add(New DBSpalte With {.DBName = "Datum", .DisplayName = "Datum", .SpaltenTyp = DBSpalte.ColTyp.Datum})
        DBListe.Add(New DBSpalte With {.DBName = "PGehalt", .DisplayName = "P2O5-Gehalt", .SpaltenTyp = DBSpalte.ColTyp.P2O5Gehalt, .IstOxyd = True})
        DBListe.Add(New DBSpalte With {.DBName = "PGehalt", .DisplayName = "P-Gehalt", .SpaltenTyp = DBSpalte.ColTyp.PGehalt, .IstReinElement = True})
        DBListe.Add(New DBSpalte With {.DBName = "PKlasse", .DisplayName = "P-Klasse", .SpaltenTyp = DBSpalte.ColTyp.PKlasse})

        DBListe.Add(New DBSpalte With {.DBName = "KGehalt", .DisplayName = "K2O-Gehalt", .SpaltenTyp = DBSpalte.ColTyp.K2OGehalt, .IstOxyd = True})
        DBListe.Add(New DBSpalte With {.DBName = "KGehalt", .DisplayName = "K-Gehalt", .SpaltenTyp = DBSpalte.ColTyp.KGehalt, .IstReinElement = True})
        DBListe.Add(New DBSpalte With {.DBName = "KKlasse", .DisplayName = "K-Klasse", .SpaltenTyp = DBSpalte.ColTyp.KKlasse})

        DBListe.Add(New DBSpalte With {.DBName = "MgGehalt", .DisplayName = "Mg-Gehalt", .SpaltenTyp = DBSpalte.ColTyp.MgGehalt})
        DBListe.Add(New DBSpalte With {.DBName = "MgKlasse", .DisplayName = "Mg-Klasse", .SpaltenTyp = DBSpalte.ColTyp.MgKlasse})

        DBListe.Add(New DBSpalte With {.DBName = "pHWert", .DisplayName = "pH-Wert", .SpaltenTyp = DBSpalte.ColTyp.pHWert})
        DBListe.Add(New DBSpalte With {.DBName = "KalkBedarf", .DisplayName = "Kalkbedarf", .SpaltenTyp = DBSpalte.ColTyp.Kalkbedarf})
        DBListe.Add(New DBSpalte With {.DBName = "CaKlasse", .DisplayName = "Ca-Klasse", .SpaltenTyp = DBSpalte.ColTyp.CaKlasse})

        DBListe.Add(New DBSpalte With {.DBName = "Humus", .DisplayName = "Humusgehalt", .SpaltenTyp = DBSpalte.ColTyp.Humus})
        DBListe.Add(New DBSpalte With {.DBName = "Humus", .DisplayName = "Humus-Klasse", .SpaltenTyp = DBSpalte.ColTyp.HumusKlasse})

        DBListe.Add(New DBSpalte With {.DBName = "Ton", .DisplayName = "Tongehalt", .SpaltenTyp = DBSpalte.ColTyp.Ton})

        DBListe.Add(New DBSpalte With {.DBName = "Bodenart", .DisplayName = "Bodenart", .SpaltenTyp = DBSpalte.ColTyp.Bodenart})
        DBListe.Add(New DBSpalte With {.DBName = "NutzTyp", .DisplayName = "Nutzungstyp", .SpaltenTyp = DBSpalte.ColTyp.AGTyp})
    End Sub

    ''' <summary>
    ''' Creates the six requirements in display order. AnfKeineGleich is the only one set to
    ''' fulfilled here; SpaltenTypen recomputes all of them on each type change.
    ''' </summary>
    Private Sub Anforderungen()
        AnfName = New Mindestanforderung("Name")
        Mindestanforderungen.Add(AnfName)
        AnfDatum = New Mindestanforderung("Datum")
        Mindestanforderungen.Add(AnfDatum)
        AnfBodenart = New Mindestanforderung("Bodenart")
        Mindestanforderungen.Add(AnfBodenart)
        AnfPGehalt = New Mindestanforderung("P-Gehaltswert")
        Mindestanforderungen.Add(AnfPGehalt)
        AnfKGehalt = New Mindestanforderung("K-Gehaltswert")
        Mindestanforderungen.Add(AnfKGehalt)
        AnfKeineGleich = New Mindestanforderung("Keine Spaltentyp mehrfach vergeben") With {.Erfuellt = True}
        Mindestanforderungen.Add(AnfKeineGleich)

    End Sub

    ''' <summary>
    ''' Filled by Anforderungen; the Anf fields point into this list, so DatenOK and SpaltenTypen
    ''' rely on Anforderungen having run.
    ''' </summary>
    Public Property Mindestanforderungen As New List(Of Mindestanforderung)


    Public Property Spaltenliste As New ObjectModel.ObservableCollection(Of BuSpalte)
    ''' <summary>
    ''' Number of data rows read after the header; bounds the row loop in ProbenErstellen.
    ''' </summary>
    Dim Zeilen As Integer

    ''' <summary>
    ''' Must run before Show, since it creates the requirements that DatenOK reads and the columns
    ''' the dialog maps.
    ''' </summary>
    Public Sub DateiAuswerten()
        DBListeErstellen()

        Anforderungen()


        ' Reads semicolon-separated fields, honouring quotes, in the system's default code page.
        ' DateiName must have been set, for example by Laden.
        Using parser As New FileIO.TextFieldParser(DateiName, System.Text.Encoding.Default)

            With parser
                .HasFieldsEnclosedInQuotes = True
                .SetDelimiters(";")

                ' The first record is the header; each of its fields becomes one column named
                ' after it, numbered from 0.
                Dim Felder = .ReadFields()

                Dim num = 0

                For Each Feld In Felder
                    Dim NSpalte = New BuSpalte With {.Nummer = num, .Name = Feld, .Spalten = DBListe, .AktuelleSpalte = ErsteSpalte}
                    ' Every type change in the dialog re-runs SpaltenTypen, which keeps the
                    ' requirements and mappings current.
                    AddHandler NSpalte.SpaltenTypChanged, AddressOf SpaltenTypen
                    Spaltenliste.Add(NSpalte)
                    num += 1
                Next
                ' num is reused as the data-row counter.
                num = 0

                Do While Not .EndOfData

                    num += 1


                    Felder = .ReadFields()
                    Dim i = 0
                    For Each Feld In Felder
                        ' Fields beyond the header's count are dropped. With a three-field header,
                        ' the row "a;b;c;d" stores a, b and c, and the row "a;b" stores a, b and
                        ' an empty cell.
                        If Not i < Spaltenliste.Count Then Exit For
                        Spaltenliste(i).Werte.Add(Feld)
                        i += 1


                    Next
                    ' Missing trailing fields count as empty cells, so every column keeps one
                    ' value per row.
                    For j = i To Spaltenliste.Count - 1
                        Spaltenliste(j).Werte.Add("")
                    Next

                Loop

                Zeilen = num

            End With

        End Using

    End Sub

    ''' <summary>
    ''' Date entered by hand in the dialog, used for rows without a parsable date and validated
    ''' through Item.
    ''' </summary>
    Public Property Datum As Date?
    ''' <summary>
    ''' True while some column carries the Datum type; set by SpaltenTypen.
    ''' </summary>
    Public Property HatDatum As Boolean

    ''' <summary>
    ''' One entry per distinct text in the Bodenart column, mapping it to a master-data soil type.
    ''' </summary>
    Public Property BodenArten As New ObjectModel.ObservableCollection(Of BodenartMapping)

    Public Property AckerGLTypen As New ObjectModel.ObservableCollection(Of AckerGLMapping)

    ''' <summary>
    ''' True while some column carries the AGTyp type.
    ''' </summary>
    Public Property HatAckerGruenland As Boolean

    ''' <summary>
    ''' Only "Datum" is validated: without a date it returns the message and clears HandDatum,
    ''' otherwise it sets HandDatum. Each call raises DatenOK's change because HandDatum feeds that
    ''' result; other names return an empty string.
    ''' </summary>
    Default Public ReadOnly Property Item(columnName As String) As String Implements System.ComponentModel.IDataErrorInfo.Item
        Get
            Dim Gehler As String = ""
            Select Case columnName
                Case "Datum"
                    If Datum Is Nothing Then
                        Gehler = "Datum eintragen"
                        HandDatum = False
                    Else
                        HandDatum = True
                    End If

            End Select

            OnPropertyChanged("DatenOK")

            Return Gehler
        End Get
    End Property

    Public ReadOnly Property [Error] As String Implements System.ComponentModel.IDataErrorInfo.[Error]
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' The Anf fields are Nothing until Anforderungen has run. The date requirement holds through a
    ''' date column or a hand-entered date; the other five must all be met.
    ''' </summary>
    Public ReadOnly Property DatenOK As Boolean
        Get
            Return AnfName.Erfuellt And AnfBodenart.Erfuellt And AnfKGehalt.Erfuellt And AnfPGehalt.Erfuellt And (AnfDatum.Erfuellt OrElse HandDatum) And AnfKeineGleich.Erfuellt
        End Get
    End Property

    ''' <summary>
    ''' Set by Item: True while Datum holds a value.
    ''' </summary>
    Dim HandDatum As Boolean

    ''' <summary>
    ''' Column from which BodenArten was last built, used to detect a switch to another Bodenart
    ''' column.
    ''' </summary>
    Dim BodenartQuelle As BuSpalte

    ''' <summary>
    ''' Recomputes every requirement and mapping flag from scratch after any column type change, so
    ''' repeated calls give the same result for the same assignment.
    ''' </summary>
    Private Sub SpaltenTypen()

        HatDatum = False
        AnfName.Erfuellt = False
        AnfDatum.Erfuellt = False
        AnfKGehalt.Erfuellt = False
        AnfPGehalt.Erfuellt = False
        AnfKeineGleich.Erfuellt = True
        HatAckerGruenland = False


        Dim hatBodenart As Boolean = False
        Dim SBodenart As BuSpalte = Nothing
        Dim SEigenschaft As BuSpalte = Nothing

        ' Each column has a single type, so the ElseIf chain sets at most one flag per column. If
        ' two columns share a type, the later one sets SBodenart or SEigenschaft.
        For Each Spalte In Spaltenliste
            Spalte.Doppelt = False
            If Spalte.AktuelleSpalte.SpaltenTyp = DBSpalte.ColTyp.Datum Then
                HatDatum = True
                AnfDatum.Erfuellt = True
            ElseIf Spalte.AktuelleSpalte.SpaltenTyp = DBSpalte.ColTyp.Bodenart Then
                SBodenart = Spalte
                hatBodenart = True
            ElseIf Spalte.AktuelleSpalte.SpaltenTyp = DBSpalte.ColTyp.PGehalt Then
                AnfPGehalt.Erfuellt = True
            ElseIf Spalte.AktuelleSpalte.SpaltenTyp = DBSpalte.ColTyp.P2O5Gehalt Then
                AnfPGehalt.Erfuellt = True
            ElseIf Spalte.AktuelleSpalte.SpaltenTyp = DBSpalte.ColTyp.KGehalt Then
                AnfKGehalt.Erfuellt = True
            ElseIf Spalte.AktuelleSpalte.SpaltenTyp = DBSpalte.ColTyp.K2OGehalt Then
                AnfKGehalt.Erfuellt = True
            ElseIf Spalte.AktuelleSpalte.SpaltenTyp = DBSpalte.ColTyp.Name Then
                AnfName.Erfuellt = True
            ElseIf Spalte.AktuelleSpalte.SpaltenTyp = DBSpalte.ColTyp.AGTyp Then
                HatAckerGruenland = True
                SEigenschaft = Spalte
            End If

            ' Compares each column with every other one, so both columns of a duplicated pair are
            ' marked Doppelt; types not above ColTyp.Keine never count as duplicates.
            For Each P In Spaltenliste
                If Not P Is Spalte Then
                    If P.AktuelleSpalte.SpaltenTyp > DBSpalte.ColTyp.Keine Then
                        If P.AktuelleSpalte.SpaltenTyp = Spalte.AktuelleSpalte.SpaltenTyp Then
                            Spalte.Doppelt = True
                            AnfKeineGleich.Erfuellt = False
                        End If
                    End If
                End If
            Next

        Next

        ' A hand-entered date stands in for a missing date column.
        If Not AnfDatum.Erfuellt AndAlso HandDatum Then AnfDatum.Erfuellt = True


        If hatBodenart Then
            ' The mapping list is built only while it is empty. Switching directly to another
            ' Bodenart column clears it so it is rebuilt from the new column, and removing the
            ' column type clears it below. Distinct values keep their first-seen order.
            If SBodenart IsNot BodenartQuelle Then BodenArten.Clear()
            BodenartQuelle = SBodenart
            If BodenArten.Count = 0 Then
                Dim Bodenliste As New List(Of String)
                ' Empty cells, including padded ones, also yield an entry, though ProbenErstellen
                ' skips empty cells.
                For Each Wert In SBodenart.Werte
                    If Not Bodenliste.Contains(Wert) Then Bodenliste.Add(Wert)
                Next

                For Each T In Bodenliste
                    Dim Bart = DModell.Stammdaten.Bodenart.GetElement(T)
                    ' A text with no matching master-data soil type defaults to the fifth list
                    ' entry, which the user can change in the dialog.
                    If Bart Is Nothing Then Bart = DModell.Stammdaten.Bodenart.GetList(4)
                    BodenArten.Add(New BodenartMapping With {.ProbenWert = T, .AktuelleBodenart = Bart})
                Next

            End If
        Else
            BodenArten.Clear()
        End If

        AnfBodenart.Erfuellt = hatBodenart

        If HatAckerGruenland Then
            ' Built only while empty, with each distinct value mapped to the first land-use type.
            ' It is cleared only when no column carries AGTyp, so moving that type to another
            ' column keeps the old entries.
            If AckerGLTypen.Count = 0 Then
                Dim AGliste As New List(Of String)
                For Each Wert In SEigenschaft.Werte
                    If Not AGliste.Contains(Wert) Then AGliste.Add(Wert)
                Next

                For Each T In AGliste
                    AckerGLTypen.Add(New AckerGLMapping With {.ProbenWert = T, .AktuellerAGTyp = DModell.Stammdaten.NutzTyp.GetList(0)})
                Next
            End If
        Else
            AckerGLTypen.Clear()
        End If

        ' Notifies the dialog of the recomputed values it binds to.
        OnPropertyChanged("HatDatum")
        OnPropertyChanged("BodenArten")
        OnPropertyChanged("DatenOK")
        OnPropertyChanged("HatAckerGruenland")

    End Sub

End Class
End Namespace
