Namespace ExportExcel
Public Class WasserBlatt
    Inherits ViewModelMaster

    ''' <summary>
    ''' Writes one row per matching field into xWS, which is used late-bound through Range with an
    ''' address string such as "B5". Each field's data goes into columns B to F, and its bookings go
    ''' into day columns further right.
    ''' </summary>
    Public Sub New(xWS As Object)
        ' First data row on the sheet; it is advanced once per field at the end of the loop.
        Dim StartZeile = 5
        ' Only fields of the current year that are sown but not yet harvested.
        Dim Schlag = From S As Datenmodel.GrundDaten.Schlaege.Schlag In Me.DModell.Grunddaten.Schlaege.SchlagListe.Values Where
                     S.Anzeigen = True AndAlso S.Erntejahr = Me.DModell.AktuellesJahr AndAlso S.Betrieb Is Me.DModell.AktuellerBetrieb AndAlso
                     S.BestellBeginn.HasValue = True AndAlso S.ErnteBeginn.HasValue = False Order By S.Name
        ' Column offset added to the day index, so the earliest day columns come after the field
        ' data.
        Dim Ernte As Integer = 5
        Dim Tageszaehlung As String
        ' Days up to the end of February, so 1 March gives TagDiff 1.
        Dim AddZ As Integer = If(Date.IsLeapYear(Me.DModell.AktuellesJahr), 60, 59)
        Try
            For Each S In Schlag
                xWS.Range("B" & StartZeile) = S.Name
                xWS.Range("C" & StartZeile) = S.Flaeche
                xWS.Range("D" & StartZeile) = S.BestellBeginn.Value.ToShortDateString
                xWS.Range("E" & StartZeile) = S.Hauptkultur.Name
                If S.Sorten IsNot Nothing AndAlso S.Sorten.Count > 0 Then
                    xWS.Range("F" & StartZeile) = S.Sorten.FirstOrDefault()?.Name
                End If
                For Each Z In S.BuchungsZuordnungen.Values
                    ' January and February would fall left of the day columns.
                    If Z.Datum.Month > 2 Then
                        Dim Tag As Integer = Z.Datum.Date.DayOfYear
                        Dim TagDiff As Integer = Tag - AddZ
                        Dim T2 = TagDiff * 2
                        ' Each day takes two columns, the second one for bookings after 11:59.
                        ' Example: 1 March 14:00 in a non-leap year gives DayOfYear 60, TagDiff 1,
                        ' T2 2 and XZahl 2+5+1 = 8, which is column "I"; the same day in the
                        ' morning gives 7, column "H".
                        Dim XZahl As Integer = T2 + Ernte + If(Z.Datum.Hour > 11, 1, 0)
                        Tageszaehlung = Spalte(XZahl)
                        ' When several bookings land in the same half-day cell, each one
                        ' overwrites the last, so the final booking in the dictionary's order is
                        ' what stays.
                        Select Case Z.Sammelbuchung.Bereich
                            Case Datenmodel.Buchen.BuchungsBereich.Mechanisch
                                ' Mechanical bookings are marked only when the activity id equals
                                ' this key; any other activity leaves the cell empty.
                                If Z.Sammelbuchung.Taetigkeit.Id = Datenmodel.Stuff.KeyFunktionen.GetUUIDfromValue(25, 21, Nothing) Then
                                    xWS.Range(Tageszaehlung & StartZeile) = "Ha"
                                End If
                            Case Datenmodel.Buchen.BuchungsBereich.Ernte
                                xWS.Range(Tageszaehlung & StartZeile) = "PS"
                            Case Datenmodel.Buchen.BuchungsBereich.Wassergabe
                                ' Only the first water detail is used, and its quantity is written
                                ' into the cell.
                                Dim Det = DirectCast(Z.Sammelbuchung.Details.FirstOrDefault(Function(W) TypeOf W Is Datenmodel.Buchen.WaDetail), Datenmodel.Buchen.WaDetail)
                                If Det IsNot Nothing Then
                                    xWS.Range(Tageszaehlung & StartZeile) = Det.Menge
                                End If
                        End Select

                    End If
                Next

                StartZeile += 1
            Next

        Catch ex As Exception
            ' An exception stops the export at that point, and rows already written stay in the
            ' sheet.
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Zero-based column index to letters: 0 is A, 25 is Z, 26 is AA. Only two letters, so up to
    ''' ZZ.
    ''' </summary>
    Private Function Spalte(Nummer As Integer) As String
        Dim Zahl = Nummer \ 26
        Dim Rest = Nummer Mod 26
        ' Example: 27 gives Zahl 1 and Rest 1, so the letters for 0 and 1, which is "AB".
        Return If(Zahl = 0, GetBuchstabe(Rest), GetBuchstabe(Zahl - 1) & GetBuchstabe(Rest))
    End Function
    Private Function GetBuchstabe(value As Integer) As Char
        ' Adding 65 maps 0 to 25 onto the character codes of A to Z.
        Return If(value = -1, vbNullChar, Chr(value + 65))
    End Function
End Class
End Namespace
