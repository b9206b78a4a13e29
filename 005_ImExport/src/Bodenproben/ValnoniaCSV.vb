' Imports a semicolon-separated lab export of soil and Nmin analyses, turning rows into soil
' samples, field assignments and Nmin bookings kept by the BodenprobenMaster base. Verarbeiten
' reads the header first, so HeaderAnalyse fills the column indices that ZeileAuswerten needs for
' every later row. Consecutive rows that share a sample number add element values to the one
' sample held in BU. OnNminEdit lets a user pick a field for an Nmin booking through the filtered
' SchlagListe view. Speichern adds queries only for records that ended up with a field, and only
' when SchlagzuordnungSpeichern is set.
Imports Datenmodel
Imports Datenmodel.GrundDaten
Imports Datenmodel.Stammdaten
Imports Microsoft.VisualBasic.FileIO

Namespace Bodenproben

    Public Class ValnoniaCSV
        Inherits BodenprobenMaster
        ''' <summary>
        ''' Column indices set by HeaderAnalyse. A value of -1 marks a column as absent, while
        ''' fields without an initializer start at 0 and so point at the first column until a header
        ''' sets them.
        ''' </summary>
        Private Jahr As Integer = -1
        Private Element As Integer
        Private Wert1 As Integer
        Private Wert2 As Integer
        Private Wert3 As Integer = -1
        Private SchlagNr As Integer = -1
        Private NminNr As Integer = -1
        Private Zusatz As Integer

        ''' <summary>
        ''' Filter state for the field picker. Betrieb is the current farm at the time this importer
        ''' is created, and OnNminEdit sets Jahr for each edit.
        ''' </summary>
        Private SchlagFilt As New SchlagFilter With {.Betrieb = DModell.AktuellerBetrieb}
        ''' <summary>
        ''' Soil sample of the last processed sample number, kept between rows so that consecutive
        ''' rows with that number fill the same sample.
        ''' </summary>
        Private BU As Datenmodel.GrundDaten.BodenProben.BUWert
        Private Class SchlagFilter
            Public Jahr As Integer
            Public Betrieb As Betriebe.Betrieb
            ''' <summary>
            ''' Accepts only fields that are shown, have the filter year and are the very same farm
            ''' object; any other item type is rejected.
            ''' </summary>
            Public Function Fiter(item As Object) As Boolean
                Dim S = TryCast(item, Schlaege.Schlag)
                If Not S Is Nothing Then
                    Return S.Anzeigen AndAlso S.Erntejahr = Me.Jahr AndAlso S.Betrieb Is Me.Betrieb
                Else
                    Return False
                End If
            End Function
        End Class


        Public Overrides Sub Verarbeiten(Datei As String, Labor As Integer)

            Using r As New TextFieldParser(Datei, System.Text.Encoding.Default)
                With r
                    .HasFieldsEnclosedInQuotes = True
                    .SetDelimiters(";")
                    HeaderAnalyse(.ReadFields)
                    ' Without a date column the user must enter one date for all rows, and
                    ' cancelling ends the import before any data row is read.
                    If SpalteDatum = -1 Then
                        If DatumErfragen() = False Then
                            Exit Sub
                        Else
                            ProbenDatum = Datum
                        End If
                    End If
                    Do While Not .EndOfData
                        ZeileAuswerten(.ReadFields)
                    Loop
                End With

            End Using

        End Sub
        Public Property SchlagzuordnungSpeichern As Boolean
        ''' <summary>
        ''' Handles one data row: it finds the year and the matching field, then builds or extends a
        ''' soil sample and, for the current year only, an Nmin booking.
        ''' </summary>
        Public Overrides Sub ZeileAuswerten(Values() As String)
            Dim tbn As Integer
            ' The year comes from the year column if there is one, else from the sample date. With
            ' neither, tbn stays 0 and no field is searched.
            If Jahr > -1 Then
                tbn = Values(Jahr)
            ElseIf SpalteDatum > -1 Then
                tbn = CDate(Values(SpalteDatum)).Year

            End If
            Dim Schlag As Schlaege.Schlag = Nothing
            ' The lookup covers only the current farm and harvest year tbn. The number column wins
            ' over the name, which is compared trimmed and case-insensitive. An unparsable number
            ' leaves SNr at 0.
            If tbn > 2000 Then
                If SchlagNr > -1 Then
                    Dim SNr As Integer = 0
                    Integer.TryParse(Values(SchlagNr), SNr)
                    Schlag = DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(S) S.Erntejahr = tbn AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.SchlagNr = SNr).FirstOrDefault
                ElseIf SpalteName > -1 Then
                    Schlag = DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(S) S.Erntejahr = tbn AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Name.Trim.ToLower = Values(SpalteName).Trim.ToLower).FirstOrDefault

                End If
            End If
            'Bodenproben
            If SpalteNummer > -1 AndAlso Not String.IsNullOrWhiteSpace(Values(SpalteNummer)) Then
                ' A row whose sample number matches the previous sample counts as another element
                ' of it, so no new sample is made.
                If Not BU Is Nothing AndAlso BU.ProbenNr = Values(SpalteNummer) Then
                Else
                    Dim PDatum As Date = If(SpalteDatum > -1, CDate(Values(SpalteDatum)), CDate(ProbenDatum))
                    ' An existing sample with the same number and date marks the row as already
                    ' imported. BU is still built and filled, but it is not added to ProbenListe
                    ' and gets no assignment.
                    Dim BuWert = DModell.Grunddaten.BodenProben.BodenProbenListe.Values.Where(Function(B) B.ProbenNr = Values(SpalteNummer) AndAlso B.Datum = PDatum).FirstOrDefault
                    BU = New Datenmodel.GrundDaten.BodenProben.BUWert(DModell.Grunddaten.BodenProben)
                    BU.CreateNewId()
                    BU.ProbenNr = Values(SpalteNummer)
                    ' The name joins field number and field name with a space, e.g. 12 and North
                    ' give "12 North".
                    If SchlagNr > -1 Then BU.Name = Values(SchlagNr) & " "
                    BU.Name &= Values(SpalteName)
                    Dim bo = Values(SpalteBodenart)

                    ' Acute accent characters are stripped from the soil type text before the
                    ' lookup.
                    bo = bo.Replace("´", "")
                    BU.Bodenart = DModell.Stammdaten.Bodenart.GetElement(bo)
                    BU.Datum = PDatum
                    If BuWert Is Nothing Then
                        ProbenListe.Add(BU)
                        Dim Z As New Datenmodel.GrundDaten.BodenuntersuchungsZuordnungen.BUZuodnung(DModell.Grunddaten.ProbenZuodrnung)
                        Z.Probe = BU
                        Z.CreateNewId()
                        Z.Gewichtung = 1
                        ' The field is set only when one was found and it has no soil-sample
                        ' assignments yet. When Schlag is Nothing the comparison yields Nothing,
                        ' which If treats as false.
                        If Schlag?.BodenUntersuchungsZuordnungen.Count = 0 Then
                            Z.Schlag = Schlag
                        End If
                        BUZoListe.Add(Z)
                    End If

                End If

                If BU IsNot Nothing Then
                    ' Each row carries one element. Its value always comes from the 0-30cm column,
                    ' and the content class is derived from value, element and soil type group.
                    Select Case Values(Element)
                        Case "pH-Wert"
                            BU.pHWert = Values(Wert1)

                        Case "Phosphor"

                            BU.P2O5Gehalt = Values(Wert1)
                            BU.PKlasse = DModell.Stammdaten.KKlasse.GetElement(Gehaltsklassen(BU.P2O5Gehalt, NährstoffElement.P, BU.Bodenart.Bodenartgruppe))
                        Case "Kalium"
                            BU.K2OGehalt = Values(Wert1)
                            BU.KKlasse = DModell.Stammdaten.KKlasse.GetElement(Gehaltsklassen(BU.K2OGehalt, NährstoffElement.K, BU.Bodenart.Bodenartgruppe))
                        Case "Magnesium"
                            BU.MgGehalt = Values(Wert1)
                            BU.MgKlasse = DModell.Stammdaten.KKlasse.GetElement(Gehaltsklassen(BU.MgGehalt, NährstoffElement.Mg, BU.Bodenart.Bodenartgruppe))
                    End Select
                End If
            End If
            'Nmin
            If NminNr > -1 AndAlso Not String.IsNullOrWhiteSpace(Values(NminNr)) Then

                ' Nmin bookings are built only for rows whose year is the current calendar year.
                If tbn = Now.Year Then
                    Dim SmB As New Buchen.Sammelbuchung(DModell.Buchungen.Sammelbuchungen) With {.Bereich = Buchen.BuchungsBereich.NminWert, .Status = Buchen.BuchungsStatus.Gebucht}
                    SmB.CreateNewId()
                    Dim ND As New Buchen.NminDetail(Buchen.NminDetails.Instance(Nothing)) With {.NminHerkunft = DModell.Stammdaten.NminHerkunft.GetElement(1)}
                    ND.Sammelbuchung = SmB
                    ND.CreateNewId()
                    SmB.Details.Add(ND)
                    ' Tiefe ends at the deepest layer with a value, e.g. 0-30 = 40, 30-60 = 25 and
                    ' an empty 60-90 give 30, then 60. CInt throws on non-numeric text.
                    ND.N0030 = CInt(Values(Wert1))
                    ND.Tiefe = 30
                    ND.ProbeNr = Values(NminNr)
                    If Not String.IsNullOrWhiteSpace(Values(Wert2)) Then
                        ND.N3060 = CInt(Values(Wert2))
                        ND.Tiefe = 60
                    End If
                    If Wert3 > -1 AndAlso Not String.IsNullOrWhiteSpace(Values(Wert3)) Then
                        ND.N6090 = CInt(Values(Wert3))
                        ND.Tiefe = 90
                    End If
                    Dim Z As New Buchen.BuchungsZuordnung(DModell.Buchungen.BuchungsZuordnungen)
                    Z.Sammelbuchung = SmB
                    Z.Datum = If(SpalteDatum > -1, CDate(Values(SpalteDatum)), CDate(ProbenDatum))
                    Z.CreateNewId()
                    ' The comment gets field number, name and addition; it is cut down to the
                    ' addition alone once the booking is tied to a field.
                    If SchlagNr > -1 Then SmB.Kommentar = Values(SchlagNr) & " "

                    SmB.Kommentar &= Values(SpalteName) & " " & Values(Zusatz)

                    ' The booking is tied to the field only if that field has no Nmin booking on
                    ' the same date yet. Otherwise it stays without a field and can be assigned
                    ' through OnNminEdit.
                    If Not Schlag Is Nothing Then
                        Dim bz = Schlag.BuchungsZuordnungen.Values.Where(Function(S) S.Datum = Z.Datum AndAlso S.Sammelbuchung.Bereich = Buchen.BuchungsBereich.NminWert).FirstOrDefault
                        If bz Is Nothing Then
                            Z.Schlag = Schlag
                            SmB.Kommentar = Values(Zusatz)
                        End If

                    End If
                    SmB.Zuordnungen.Add(Z)

                    ' Every Nmin booking of the current year is listed, with or without a field.
                    NminProben.Add(Z)
                End If
            End If
        End Sub

        Public Property AktuelleNmin As Buchen.BuchungsZuordnung
        ''' <summary>
        ''' Preselects the booking's field and limits the picker to the current farm's fields of the
        ''' booking's year. The choice is written back only when the dialog returns true.
        ''' </summary>
        Public Sub OnNminEdit()
            AktuellerSchlag = AktuelleNmin.Schlag
            SchlagFilt.Jahr = AktuelleNmin.Datum.Year
            FiltereSchlaege()
            OnPropertyChanged("AktuellerSchlag")
            Dim D As New fwpValnoniaNminEdit
            D.DataContext = Me
            If D.ShowDialog Then
                AktuelleNmin.Schlag = AktuellerSchlag
                AktuelleNmin.OnPropertyChanged("Schlag")
            End If


        End Sub

        Private Sub FiltereSchlaege()
            SchlagListe.Filter = AddressOf SchlagFilt.Fiter
        End Sub
        ' Held as Object so the class loads where WPF is missing; made on first use.
        Private _SchlagListe As Object
        ''' <summary>
        ''' A lazily created view over the field collection; FiltereSchlaege replaces its filter.
        ''' </summary>
        Public Property SchlagListe As System.Windows.Data.ListCollectionView
            Get
                If _SchlagListe Is Nothing Then _SchlagListe = New System.Windows.Data.ListCollectionView(DModell.Grunddaten.Schlaege.SchlagListe.DataCollection)
                Return _SchlagListe
            End Get
            Set(value As System.Windows.Data.ListCollectionView)
                _SchlagListe = value
            End Set
        End Property
        Public Property AktuellerSchlag As Schlaege.Schlag

        ''' <summary>
        ''' Skips field assignments and Nmin bookings that have no field. The base Speichern runs
        ''' afterwards in either case.
        ''' </summary>
        Friend Overrides Sub Speichern()
            If SchlagzuordnungSpeichern = True Then
                For Each SU In BUZoListe
                    If Not SU.Schlag Is Nothing Then

                        Me.Querys.AddRange(SU.Speichern(False, True, Nothing))
                    End If
                Next

                For Each s In NminProben
                    If Not s.Schlag Is Nothing Then

                        Me.Querys.AddRange(s.Sammelbuchung.Speichern(False, True, Nothing))
                    End If
                Next

            End If
            MyBase.Speichern()
        End Sub
        ''' <summary>
        ''' Matches exact header texts, and alternative spellings share a case. Unknown headers are
        ''' ignored, and a repeated header keeps the last index.
        ''' </summary>
        Public Overrides Sub HeaderAnalyse(Headers() As String)
            Me.ZellenTrimmen = True

            For i = 0 To Headers.Count - 1
                Dim h = Headers(i)

                Select Case h
                    Case "Nmin-Nr", "AnalyseNr Nmin"
                        NminNr = i


                    Case "Jahr"

                        Me.Jahr = i

                    Case "Probenahme", "Probedatum"
                        Me.SpalteDatum = i

                    Case "PK-Nr. 1", "AnalyseNr PK1"
                        Me.SpalteNummer = i

                    Case "Schlagbezeichnung"
                        Me.SpalteName = i

                    Case "Bodenart1"
                        Me.SpalteBodenart = i

                    Case "Schlag-Nr.", "Schlag-Betriebs-Nr."
                        Me.SchlagNr = i

                    Case "Element"
                        Me.Element = i


                    ' Depth columns; 0-30cm is also the value column for soil sample elements.
                    Case "0-30cm"

                        Me.Wert1 = i

                    Case "30-60cm"
                        Me.Wert2 = i


                    Case "60-90cm"
                        Me.Wert3 = i

                    Case "Schlagzusatz"
                        Me.Zusatz = i



                End Select
            Next


        End Sub

    End Class
End Namespace
