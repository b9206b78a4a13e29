' Builds an Excel harvest report for the current farm and year, grouped by crop, variety, clone
' and usage. The constructor first walks the visible sets of the selected plots and builds a
' nested dictionary tree (KulturSorten → SortenMitKlon → KlonVerwendung → VerwendungMenge), adding
' up planted area. A second pass adds harvest booking details to the usage leaves of that tree.
' The tree is then written row by row, sorted by name, with a SUM formula for each crop. The
' second pass looks up crop, variety and clone with Dictionary.Item, which throws
' KeyNotFoundException if the first pass did not create that key.
Imports System.Runtime.InteropServices
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.Buchen
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Schlaege
Imports Datenmodel.GrundDaten.Saetze
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Betriebsmittel.Sorten
Imports Datenmodel.Betriebsmittel.SortenKlone
Imports Datenmodel.GrundDaten.Kulturen
Imports Datenmodel.Stammdaten.NutzungsTypen

Namespace ExportExcel
''' <summary>
''' All the work happens in the constructor. The object keeps no report state afterwards.
''' </summary>
Friend Class ErntemengeSorten
    Inherits ViewModelMaster
    ''' <summary>
    ''' One node per crop. Fläche and Anzahl are recalculated from SortenListe on every read, so
    ''' they always match the current contents of the tree.
    ''' </summary>
    Public Class KulturSorten
        Public Property Kultur As Kultur
        Public Property SortenListe As New Dictionary(Of Datenmodel.Betriebsmittel.Sorten.Sorte, SortenMitKlon)
        Public ReadOnly Property Fläche As Double
            Get
                Return SortenListe.Values.Sum(Function(S As SortenMitKlon) S.Fläche)
            End Get
        End Property
        ''' <summary>
        ''' Counts usage entries, not sets. A crop with area but no harvest bookings has Anzahl 0,
        ''' and the output loop skips it.
        ''' </summary>
        Public ReadOnly Property Anzahl As Integer
            Get
                Return SortenListe.Values.Sum(Function(S As SortenMitKlon) S.Anzahl)
            End Get
        End Property
    End Class
    Public Class SortenMitKlon
        Public Property Sorte As Datenmodel.Betriebsmittel.Sorten.Sorte
        ''' <summary>
        ''' Keyed by clone object. Sets without a Mutant all share the single empty-named clone
        ''' created in the constructor, so they form one entry.
        ''' </summary>
        Public Property KlonListe As New Dictionary(Of SortenKlon, KlonVerwendung)
        Public ReadOnly Property Fläche As Double
            Get
                Return KlonListe.Values.Sum(Function(K As KlonVerwendung) K.Fläche)
            End Get
        End Property
        Public ReadOnly Property Anzahl As Integer
            Get
                Return KlonListe.Values.Sum(Function(K As KlonVerwendung) K.Anzahl)
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Fläche is the sum of the areas of the sets for this clone. Anzahl is the number of distinct
    ''' usage types booked for it.
    ''' </summary>
    Public Class KlonVerwendung
        Public Property Klon As SortenKlon
        Public Property Fläche As Double
        Public Property VerwendungListe As New Dictionary(Of Datenmodel.Stammdaten.StammdatenMaster.StammdatenElement, VerwendungMenge)

        Public ReadOnly Property Anzahl As Integer
            Get
                Return VerwendungListe.Count
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Menge sums detail quantity times allocated area. Einheit is taken from the first detail that
    ''' created the entry.
    ''' </summary>
    Public Class VerwendungMenge
        Public Property Menge As Double
        Public Property Verwendung As New Datenmodel.Stammdaten.StammdatenMaster.StammdatenElement
        Public Property Einheit As String
    End Class

#Region "Konstruktoren"

    Public Sub New(ByVal xWS As Object)

        xWS.range("B1").Value = $"{DModell.AktuellerBetrieb.Kontakt.Vorname} {DModell.AktuellerBetrieb.Kontakt.Name}"
        xWS.range("B2").Value = DModell.AktuellerBetrieb.Kontakt.Strasse
        xWS.range("B4").Value = $"{DModell.AktuellerBetrieb.Kontakt.PLZ} {DModell.AktuellerBetrieb.Kontakt.Ort}"

        xWS.range("B6").Value = $"Erntemengen im Jahr {DModell.AktuellesJahr}"

        ' Only plots of the current year and farm qualify. Their main crop must be permanent, its
        ' category key must be "O", and they must be visible with a set list. The result is
        ' ordered by plot number.
        Dim Schläge As List(Of Schlag) = (From S As Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Erntejahr = DModell.AktuellesJahr AndAlso
                                        S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Hauptkultur.Dauerkultur AndAlso S.Anzeigen AndAlso
                                        S.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "O" AndAlso S.SatzListe IsNot Nothing Order By S.SchlagNr).ToList

        Dim KulturSortenListe As New Dictionary(Of Datenmodel.GrundDaten.Kulturen.Kultur, KulturSorten)

        Dim KS As KulturSorten
        Dim SM As SortenMitKlon

        Dim KV As KlonVerwendung
        ' Shared clone object with an empty name that represents sets without a Mutant. Later, the
        ' empty name is how the output recognises it as the "Basistyp".
        Dim MK As New Datenmodel.Betriebsmittel.SortenKlone.SortenKlon(Nothing)

        MK.Name = ""
        Dim KL As Datenmodel.Betriebsmittel.SortenKlone.SortenKlon

        For Each S As Schlag In Schläge

            For Each Satz As Datenmodel.GrundDaten.Saetze.Satz In S.SatzListe
                If Satz.Anzeigen = True Then
                    If Satz.Sorte IsNot Nothing Then
                        If Not KulturSortenListe.ContainsKey(Satz.Kultur) Then
                            KS = New KulturSorten
                            KS.Kultur = Satz.Kultur
                            KulturSortenListe.Add(KS.Kultur, KS)
                        Else
                            KS = KulturSortenListe.Item(Satz.Kultur)
                        End If
                        If Not KS.SortenListe.ContainsKey(Satz.Sorte) Then
                            SM = New SortenMitKlon
                            SM.Sorte = Satz.Sorte
                            KS.SortenListe.Add(SM.Sorte, SM)
                        Else
                            SM = KS.SortenListe.Item(Satz.Sorte)
                        End If
                        If Satz.Mutant Is Nothing Then
                            KL = MK
                        Else
                            KL = Satz.Mutant
                        End If
                        If Not SM.KlonListe.ContainsKey(KL) Then
                            KV = New KlonVerwendung
                            KV.Klon = KL
                            SM.KlonListe.Add(KV.Klon, KV)
                        Else
                            KV = SM.KlonListe.Item(KL)
                        End If
                        ' Area accumulates per clone. For example, two sets of the same variety
                        ' without a Mutant, 0.5 ha and 0.7 ha, give one clone entry of 1.2 ha.
                        KV.Fläche += Satz.Flaeche
                    End If
                End If
            Next

            ' Keeps only harvest-area assignments where both the assignment and its collective
            ' booking are visible.
            Dim Sammelbuchungen As List(Of BuchungsZuordnung) = (From b As BuchungsZuordnung In S.BuchungsZuordnungen.Values Where b.Sammelbuchung.Bereich = BuchungsBereich.Ernte AndAlso
                                                                                b.Anzeigen = True AndAlso b.Sammelbuchung.Anzeigen = True).ToList

            Dim Nutzung As Datenmodel.Stammdaten.NutzungsTypen.NutzungsTyp

            For Each Zuordnung As BuchungsZuordnung In Sammelbuchungen

                ' Skips assignments without details, without a set, or whose set has no variety or
                ' is hidden. This matches the filter of the first loop.
                If Zuordnung.Sammelbuchung.Details.Count > 0 AndAlso Zuordnung.Satz?.Sorte IsNot Nothing AndAlso Zuordnung.Satz.Anzeigen Then
                    For Each D As BuchungsDetailElementMaster In Zuordnung.Sammelbuchung.Details
                        Dim ED As ErDetail = TryCast(D, ErDetail)
                        If ED IsNot Nothing Then
                            Nutzung = ED.NutzungsTyp
                            If Nutzung Is Nothing Then
                                ' A detail without a usage type is booked under element 0 of the
                                ' usage type master data.
                                Nutzung = DirectCast(DModell.Stammdaten.NutzungsTyp.GetElement(0), Datenmodel.Stammdaten.NutzungsTypen.NutzungsTyp)
                            End If

                            If Zuordnung.Satz.Mutant Is Nothing Then
                                KL = MK
                            Else
                                KL = Zuordnung.Satz.Mutant
                            End If


                            ' Creates the usage leaf the first time this usage appears for the
                            ' clone. Its unit is fixed from that detail's agent dosing unit.
                            If Not KulturSortenListe.Item(Zuordnung.Satz.Kultur).SortenListe.Item(Zuordnung.Satz.Sorte).KlonListe.Item(KL).VerwendungListe.ContainsKey(Nutzung) Then
                                Dim VM As VerwendungMenge
                                VM = New VerwendungMenge
                                VM.Verwendung = Nutzung
                                VM.Einheit = D.Mittel.DosierEH.Name
                                KulturSortenListe.Item(Zuordnung.Satz.Kultur).SortenListe.Item(Zuordnung.Satz.Sorte).KlonListe.Item(KL).VerwendungListe.Add(VM.Verwendung, VM)
                            End If
                            ' Quantity is scaled by the assignment's area. For example, a detail
                            ' Menge of 10 with Einsatzflaeche 2 adds 20.
                            KulturSortenListe.Item(Zuordnung.Satz.Kultur).SortenListe.Item(Zuordnung.Satz.Sorte).KlonListe.Item(KL).VerwendungListe.Item(Nutzung).Menge += ED.Menge * Zuordnung.Einsatzflaeche
                        End If
                    Next
                End If
            Next

        Next


        ' A ListCollectionView with a property-path sort description gives crops in alphabetical
        ' order without changing the dictionary.
        Dim Kulturen As New ListCollectionView(KulturSortenListe.Values.ToList)
        Kulturen.SortDescriptions.Add(New ComponentModel.SortDescription("Kultur.Name", ComponentModel.ListSortDirection.Ascending))

        ' Current row. Rows 1 to 6 hold the address and title, and each crop block starts two rows
        ' below the previous block.
        Dim LN As Integer = 6

        Dim TotalFormelPos As Integer = 0

        Dim Einheit As String = ""

        For Each KulturSorte As KulturSorten In Kulturen
            ' Crops with no booked usage produce no rows at all.
            If KulturSorte.Anzahl > 0 Then
                LN += 2
                ' Remembers the crop header row so the total formula and unit can be written there
                ' after the detail rows.
                TotalFormelPos = LN
                xWS.range($"B{LN}").Value = KulturSorte.Kultur.Name
                xWS.range($"F{LN}").Value = "Gesamtfläche"
                xWS.range($"G{LN}").Value = KulturSorte.Fläche
                xWS.range($"H{LN}").Value = "ha"
                ' The fill colour is copied from cell H3 of the sheet and applied to the crop
                ' header row.
                Dim BackColor = xWS.Range("H3").Interior.Color

                xWS.Range($"B{LN}:J{LN}").Interior.Color = BackColor

                LN += 1

                Dim SortenMitKlonListe = New ListCollectionView(KulturSorte.SortenListe.Values.ToList)
                SortenMitKlonListe.SortDescriptions.Add(New ComponentModel.SortDescription("Sorte.Name", ComponentModel.ListSortDirection.Ascending))

                For Each Sorte As SortenMitKlon In SortenMitKlonListe
                    LN += 1
                    xWS.range($"C{LN}").Value = Sorte.Sorte.Name
                    xWS.range($"G{LN}").Value = Sorte.Fläche
                    xWS.range($"H{LN}").Value = "ha"
                    For Each Klone As KlonVerwendung In Sorte.KlonListe.Values
                        ' An empty name marks the shared no-Mutant clone. It gets its own
                        ' "Basistyp" row only when the variety also has real clones. Otherwise,
                        ' the variety row already shows the same area.
                        If Klone.Klon.Name = "" Then
                            If Sorte.KlonListe.Count > 1 Then
                                LN += 1
                                xWS.range($"D{LN}").Value = "Basistyp"
                                xWS.range($"G{LN}").Value = Klone.Fläche
                                xWS.range($"H{LN}").Value = "ha"
                            End If
                        Else
                            LN += 1
                            xWS.range($"D{LN}").Value = Klone.Klon.Name
                            xWS.range($"G{LN}").Value = Klone.Fläche
                            xWS.range($"H{LN}").Value = "ha"
                        End If

                        For Each VM As VerwendungMenge In Klone.VerwendungListe.Values
                            LN += 1
                            xWS.range($"E{LN}").Value = VM.Verwendung.Name
                            xWS.range($"I{LN}").Value = VM.Menge
                            xWS.range($"J{LN}").Value = VM.Einheit
                            ' Ends up holding the unit of the last usage row written, which is
                            ' shown next to the crop total.
                            Einheit = VM.Einheit
                        Next

                    Next

                Next

                xWS.range($"I{TotalFormelPos}").Formula = $"=Sum(I{TotalFormelPos + 1}:I{LN})"
                xWS.range($"J{TotalFormelPos}").Value = Einheit

            End If
        Next

    End Sub

#End Region

End Class
End Namespace
