''' <summary>
''' Filter decides for each item whether a field (Schlag) is kept, returning True only when the item
''' passes every applicable check; its Object-to-Boolean signature matches Predicate(Of Object). The
''' public fields must be set before Filter runs, because DModell and SFilter are dereferenced
''' without null checks. Checks form a chain of early returns: identity, year and farm first, then
''' two crop exclusions, then the optional SFilter criteria when FilterAktiv is set, then demo,
''' active and free-text checks that apply regardless of FilterAktiv.
''' </summary>
Class SchlagFilter
    Public DModell As Datenmodel.Daten
    Public Jahr As Integer
    Public Betrieb As Datenmodel.GrundDaten.Betriebe.Betrieb

    ''' <summary>
    ''' When True, Filter keeps only fields flagged DemoSchlag, whatever the other settings are.
    ''' </summary>
    Public TrialAfterDemo As Boolean
    ''' <summary>
    ''' Criteria record read on every call to Filter; it is never null-checked.
    ''' </summary>
    Public SFilter As SchlagFilterWerte
    ''' <summary>
    ''' Text searched for in a field's name or number; a blank or whitespace-only value turns the
    ''' search off.
    ''' </summary>
    Public FreiTextFilter As String

    Public Function Filter(ByVal item As Object) As Boolean
        ' TryCast yields Nothing for anything that is not a Schlag, so such items are rejected
        ' instead of causing an exception.
        Dim SChl As Datenmodel.GrundDaten.Schlaege.Schlag = TryCast(item, Datenmodel.GrundDaten.Schlaege.Schlag)
        If (SChl Is Nothing) Then
            Return False
        Else
            ' The base check requires a non-empty Id, the Anzeigen flag and the selected year.
            ' With ZeigeBetriebe set, the field's farm must be in AktuelleBetriebe; otherwise it
            ' must be the very Betrieb instance, because Is compares references.
            If SChl.Id <> Guid.Empty AndAlso SChl.Anzeigen AndAlso SChl.Erntejahr = Jahr AndAlso
                    If(SFilter.ZeigeBetriebe, SFilter.AktuelleBetriebe.Contains(SChl.Betrieb), SChl.Betrieb Is Betrieb) Then
                ' The Kultur looked up from key 219 is compared by reference, and fields with that
                ' main crop are hidden unless OhneAnbau is set.
                If Not SFilter.OhneAnbau AndAlso SChl.Hauptkultur Is DModell.Grunddaten.Kulturen.GetElement(Datenmodel.Stuff.KeyFunktionen.GetUUIDfromValue(Datenmodel.Stuff.KeyFunktionen.UUIDArt.Kultur, 219, Nothing)) Then
                    Return False
                ElseIf Not SFilter.XSchläge AndAlso SChl.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "X" AndAlso
                        SChl.Hauptkultur IsNot DModell.Grunddaten.Kulturen.GetElement(Datenmodel.Stuff.KeyFunktionen.GetUUIDfromValue(Datenmodel.Stuff.KeyFunktionen.UUIDArt.Kultur, 219, Nothing)) Then
                    ' Reached when the main crop belongs to category "X" but is not the key-219
                    ' crop; such fields are hidden unless XSchläge is set. Excluding the key-219
                    ' crop here leaves it governed only by OhneAnbau.
                    Return False
                Else
                    ' Every check in this block returns False as soon as it fails, so the criteria
                    ' combine with AND; none of them runs when FilterAktiv is False.
                    If SFilter.FilterAktiv Then
                        If SFilter.FilterModus = FilterModusKultur.Gruppe Then
                            ' Group mode compares the crop's KulturKategorie instance with
                            ' SFilter.Gruppe, not the Kulturgruppe itself.
                            If SChl.Hauptkultur.Kulturgruppe.KulturKategorie IsNot SFilter.Gruppe Then
                                Return False
                            End If
                        ElseIf SFilter.FilterModus = FilterModusKultur.Kultur Then
                            ' In crop mode a selected variety takes precedence over the crop. The
                            ' field passes if any Satz in SatzListe carries that Sorte, and a
                            ' Nothing SatzListe counts as no match.
                            If SFilter.AktuelleSorte IsNot Nothing Then
                                Dim SorteGefunden As Boolean = False
                                If SChl.SatzListe IsNot Nothing Then
                                    For Each sz As Datenmodel.GrundDaten.Saetze.Satz In SChl.SatzListe
                                        If sz.Sorte Is SFilter.AktuelleSorte Then
                                            SorteGefunden = True
                                        End If
                                    Next
                                End If
                                If Not SorteGefunden Then
                                    Return False
                                End If
                            Else
                                If SChl.Hauptkultur IsNot SFilter.Kultur Then
                                    Return False
                                End If
                            End If
                        End If

                        ' Ohne keeps only fields with a non-zero WSGZone, and Mit keeps only
                        ' fields whose zone is 0 or less. Any other mode applies no zone test.
                        If SFilter.WSGFilterModus = WSGAnzeigeModi.Ohne Then
                            If SChl.WSGZone = 0 Then
                                Return False
                            End If
                        ElseIf SFilter.WSGFilterModus = WSGAnzeigeModi.Mit Then
                            If SChl.WSGZone > 0 Then
                                Return False
                            End If
                        End If

                        ' Only the presence of AktuellerNmin is tested, not its value; any other
                        ' mode skips the test.
                        If SFilter.NminFilterModus = NminModi.OhneWert Then
                            If SChl.AktuellerNmin IsNot Nothing Then
                                Return False
                            End If
                        ElseIf SFilter.NminFilterModus = NminModi.MitWert Then
                            If SChl.AktuellerNmin Is Nothing Then
                                Return False
                            End If
                        End If

                        ' Fläche is text, so a blank or non-numeric entry turns the area test off.
                        ' The comparison is exact on Double: with limit "2.5" in Größer mode, a
                        ' 2.5 field is dropped and a 2.51 field is kept.
                        If SFilter.UseFlächenFilter AndAlso IsNumeric(SFilter.Fläche) Then
                            Dim F As Double
                            Double.TryParse(SFilter.Fläche, F)
                            If SFilter.FlächenFilterModus = VergleichsModi.Gleich Then
                                If SChl.Flaeche <> F Then
                                    Return False
                                End If
                            ElseIf SFilter.FlächenFilterModus = VergleichsModi.Größer Then
                                If SChl.Flaeche <= F Then
                                    Return False
                                End If
                            ElseIf SFilter.FlächenFilterModus = VergleichsModi.Kleiner Then
                                If SChl.Flaeche >= F Then
                                    Return False
                                End If
                            End If
                        End If

                        ' For NachSorte the detail item is cast to Sorte and looked up in the
                        ' field's Sorten; NachVorfrucht compares it with Vorkultur by reference. A
                        ' Nothing item skips either test.
                        If SFilter.KulturDetailModus = KulturDetailModi.NachSorte Then
                            If SFilter.KulturDetailItem IsNot Nothing Then
                                If Not SChl.Sorten.Contains(CType(SFilter.KulturDetailItem, Datenmodel.Betriebsmittel.Sorten.Sorte)) Then
                                    Return False
                                End If
                            End If
                        ElseIf SFilter.KulturDetailModus = KulturDetailModi.NachVorfrucht Then
                            If SFilter.KulturDetailItem IsNot Nothing Then
                                If SChl.Vorkultur IsNot SFilter.KulturDetailItem Then
                                    Return False
                                End If
                            End If
                        End If


                        ' Counting needs both AnzahlFiltern and a value in Anzahl. Counts start at
                        ' FilterDatum only when ZählModus is AbZeitpunkt and a date is set;
                        ' otherwise BuchungsZahlenAb receives Nothing.
                        If SFilter.AnzahlFiltern AndAlso SFilter.Anzahl.HasValue Then
                            Dim BuchungsZahl As Datenmodel.GrundDaten.Schlaege.Schlag.BuchungsAnzahlen
                            If SFilter.ZählModus = ZählModi.AbZeitpunkt AndAlso SFilter.FilterDatum.HasValue Then
                                BuchungsZahl = SChl.BuchungsZahlenAb(SFilter.FilterDatum)
                            Else
                                BuchungsZahl = SChl.BuchungsZahlenAb(Nothing)
                            End If
                            Dim ZahlAnzahl As Integer? = Nothing
                            ' Picks the Real count for the chosen area; an area with no Case here
                            ' leaves ZahlAnzahl as Nothing.
                            Select Case SFilter.FilterBereich
                                Case Bereich.MM
                                    ZahlAnzahl = BuchungsZahl.MM.Real
                                Case Bereich.BE
                                    ZahlAnzahl = BuchungsZahl.BE.Real
                                Case Bereich.PS
                                    ZahlAnzahl = BuchungsZahl.PS.Real
                                Case Bereich.MD
                                    ZahlAnzahl = BuchungsZahl.MD.Real
                                Case Bereich.WD
                                    ZahlAnzahl = BuchungsZahl.WD.Real
                                Case Bereich.BW
                                    ZahlAnzahl = BuchungsZahl.WA.Real
                                Case Bereich.KO
                                    ZahlAnzahl = BuchungsZahl.KO.Real
                                Case Bereich.WE
                                    ZahlAnzahl = BuchungsZahl.WE.Real
                                Case Bereich.ER
                                    ZahlAnzahl = BuchungsZahl.ER.Real
                                Case Bereich.AG
                                    ZahlAnzahl = BuchungsZahl.AG.Real
                                Case Bereich.BR
                                    ZahlAnzahl = BuchungsZahl.BR.Real
                            End Select
                            ' For Gleich and Größer, a field without a count falls through to the
                            ' final Else and is dropped, as is any unlisted comparison mode. For
                            ' example, Anzahl 3 in Größer mode keeps a field with 4 bookings and
                            ' drops one with 3.
                            If SFilter.AnzahlVergleichsModus = VergleichsModi.Gleich And ZahlAnzahl.HasValue Then
                                If ZahlAnzahl <> SFilter.Anzahl Then
                                    Return False
                                End If
                            ElseIf SFilter.AnzahlVergleichsModus = VergleichsModi.Größer And ZahlAnzahl.HasValue Then
                                If ZahlAnzahl <= SFilter.Anzahl Then
                                    Return False
                                End If
                            ElseIf SFilter.AnzahlVergleichsModus = VergleichsModi.Kleiner Then
                                ' Fields with no count pass only when the limit is 1 or less.
                                ' The demo, active and free-text checks below still apply.
                                If Not ZahlAnzahl.HasValue Then
                                    ' For example, Kleiner with Anzahl 1 keeps count-less fields,
                                    ' while Anzahl 2 drops them; a field with 1 booking passes
                                    ' only when Anzahl is 2 or more.
                                    If SFilter.Anzahl > 1 Then
                                        Return False
                                    End If
                                ElseIf ZahlAnzahl >= SFilter.Anzahl Then
                                    Return False
                                End If
                            Else
                                Return False
                            End If
                        End If
                    End If
                    ' TrialAfterDemo is tested first, so a non-demo field is dropped whatever
                    ' NurAktive says.
                    If TrialAfterDemo AndAlso Not SChl.DemoSchlag Then
                        Return False
                    ElseIf SFilter.NurAktive AndAlso Not SChl.Aktiv Then
                        Return False
                    End If
                    ' The field name is lower-cased before the Contains test, while FreiTextFilter
                    ' is used unchanged. A match in either the name or the text of SchlagNr is
                    ' enough to keep the field.
                    If Not String.IsNullOrWhiteSpace(FreiTextFilter) Then
                        If Not SChl.Name.ToLower.Contains(FreiTextFilter) Then
                            If Not SChl.SchlagNr.ToString.Contains(FreiTextFilter) Then
                                Return False
                            End If
                        End If
                    End If
                    Return True
                End If
            Else
                ' Items that fail the base check return here and skip every other criterion.
                Return False
            End If
        End If
    End Function
End Class
