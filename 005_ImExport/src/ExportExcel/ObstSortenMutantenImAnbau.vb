' Writes a yearly report of orchard permanent crops into a worksheet passed in as a late-bound
' object. The constructor does all the work: it writes the farm's contact details into the header
' cells, then filters the current year's plots and aggregates their plantings into a three-level
' tree of crop, variety and clone, summing areas. The nested classes hold that tree, and their
' read-only properties roll the areas up from clone to variety to crop. Finally it writes the tree
' to the sheet as one block per crop, with each block's rows going down the sheet.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Windows.Data

Imports Datenmodel
Imports Datenmodel.Betriebsmittel


Namespace ExportExcel
    Friend Class ObstSortenMutantenImAnbau

        Inherits ViewModelMaster


        ''' <summary>
        ''' One crop and its varieties, keyed by variety, so each variety appears only once per
        ''' crop.
        ''' </summary>
        Public Class KulturSorten
            Public Property Kultur As Datenmodel.GrundDaten.Kulturen.Kultur
            Public Property SortenListe As New Dictionary(Of Sorten.Sorte, SortenMitKlon)
            Public ReadOnly Property Fläche As Double
                Get
                    Return SortenListe.Values.Sum(Function(S) S.Fläche)
                End Get
            End Property
            ''' <summary>
            ''' Sums each variety's distinct clone count, not the number of plantings.
            ''' </summary>
            Public ReadOnly Property Anzahl As Integer
                Get
                    Return SortenListe.Values.Sum(Function(S) S.Anzahl)
                End Get
            End Property
        End Class
        ''' <summary>
        ''' One variety and the area planted with each of its clones, keyed by clone.
        ''' </summary>
        Public Class SortenMitKlon
            Public Property Sorte As Sorten.Sorte
            Public Property KlonListe As New Dictionary(Of Datenmodel.Betriebsmittel.SortenKlone.SortenKlon, KlonVerwendung)

            Public ReadOnly Property Fläche As Double
                Get
                    Return Me.KlonListe.Values.Sum(Function(K) K.Fläche)
                End Get
            End Property
            ''' <summary>
            ''' Counts distinct clone entries, with the base type counting as one entry, not the
            ''' number of plantings.
            ''' </summary>
            Public ReadOnly Property Anzahl As Integer
                Get
                    Return Me.KlonListe.Values.Count
                End Get
            End Property

        End Class

        Public Class KlonVerwendung
            Public Property Klon As Datenmodel.Betriebsmittel.SortenKlone.SortenKlon
            Public Property Fläche As Double
        End Class

        ''' <summary>
        ''' xWS is typed Object, so every Range and Interior call is late-bound and is resolved only
        ''' at run time.
        ''' </summary>
        Public Sub New(xWS As Object)


            xWS.range("B1").Value = DModell.AktuellerBetrieb.Kontakt.Vorname & " " & DModell.AktuellerBetrieb.Kontakt.Name
            xWS.range("B2").Value = DModell.AktuellerBetrieb.Kontakt.Strasse
            xWS.range("B4").Value = DModell.AktuellerBetrieb.Kontakt.PLZ & " " & DModell.AktuellerBetrieb.Kontakt.Ort
            xWS.range("B6").Value = "Anbau Obst-Dauerkulturen im Jahr " & DModell.AktuellesJahr

            ' Only plots of the current year and current farm count, and only those marked for
            ' display whose main crop is a permanent crop in category "O" and that have a planting
            ' list.
            Dim SL = (From S In DModell.Grunddaten.Schlaege.SchlagListe.Values
                      Where S.Erntejahr = DModell.AktuellesJahr AndAlso
                          S.Betrieb Is DModell.AktuellerBetrieb AndAlso
                          S.Hauptkultur.Dauerkultur AndAlso
                          S.Anzeigen AndAlso
                          S.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "O" AndAlso
                          S.SatzListe IsNot Nothing
                      )
            Dim KulturSortListe As New Dictionary(Of Datenmodel.GrundDaten.Kulturen.Kultur, KulturSorten)
            ' Plantings without a mutant all use this single empty-named clone instance as their
            ' key, so they add up in one base-type entry per variety.
            Dim BasisKlon As New SortenKlone.SortenKlon(Nothing) With {.Name = ""}
            For Each s In SL.ToList
                For Each A In s.SatzListe
                    ' Plantings without a variety are left out of the report entirely.
                    If A.Sorte IsNot Nothing Then
                        If Not KulturSortListe.ContainsKey(A.Kultur) Then
                            Dim KS As New KulturSorten With {.Kultur = A.Kultur}
                            KulturSortListe.Add(KS.Kultur, KS)
                        End If
                        Dim KulturSor As KulturSorten = KulturSortListe(A.Kultur)
                        If Not KulturSor.SortenListe.ContainsKey(A.Sorte) Then
                            Dim SM As New SortenMitKlon With {.Sorte = A.Sorte}
                            KulturSor.SortenListe.Add(SM.Sorte, SM)
                        End If
                        Dim SMK As SortenMitKlon = KulturSor.SortenListe(A.Sorte)
                        Dim neK As Datenmodel.Betriebsmittel.SortenKlone.SortenKlon
                        If A.Mutant Is Nothing Then
                            neK = BasisKlon
                        Else
                            neK = A.Mutant
                        End If
                        If Not SMK.KlonListe.ContainsKey(neK) Then
                            Dim K As New KlonVerwendung With {.Klon = neK}
                            SMK.KlonListe.Add(K.Klon, K)
                        End If
                        Dim KV As KlonVerwendung = SMK.KlonListe(neK)
                        ' Areas add up, so two base-type plantings of 1.2 and 0.8 ha give one
                        ' entry of 2.0 ha.
                        KV.Fläche += A.Flaeche
                    End If
                Next
            Next


            ' The property path sorts crops by their Kultur's name. Varieties are sorted the same
            ' way below, but clones keep the dictionary's enumeration order.
            Dim KList As New ListCollectionView(KulturSortListe.Values.ToList)
            KList.SortDescriptions.Add(New SortDescription("Kultur.Name", ListSortDirection.Ascending))

            ' The first crop header lands on row 8. The +2 per crop leaves an empty row between
            ' blocks.
            Dim iZ As Integer = 6
            For Each K As KulturSorten In KList
                iZ += 2
                xWS.range("B" & iZ).Value = K.Kultur.Name
                xWS.range("F" & iZ).Value = "Gesamtfläche"
                xWS.range("G" & iZ).Value = K.Fläche
                xWS.range("H" & iZ).Value = "ha"
                ' Row fill is copied from cell H3, so the template's colour in that cell sets the
                ' look of every crop header.
                Dim p = xWS.Range("H3").Interior.Color
                xWS.Range("B" & iZ & ":J" & iZ).Interior.Color = p

                ' This skips one row, so the first variety of a crop whose header is on row 8 goes
                ' on row 10.
                iZ += 1
                Dim SListe = New ListCollectionView(K.SortenListe.Values.ToList)
                SListe.SortDescriptions.Add(New SortDescription("Sorte.Name", ListSortDirection.Ascending))
                For Each S As SortenMitKlon In SListe
                    iZ += 1
                    xWS.range("C" & iZ).Value = S.Sorte.Name
                    xWS.range("G" & iZ).Value = S.Fläche
                    xWS.range("H" & iZ).Value = "ha"
                    For Each KV In S.KlonListe.Values
                        If KV.Klon.Name = "" Then
                            ' A base-type row only appears when the variety also has mutants. With
                            ' base plantings alone, the variety row already shows the same area.
                            ' Example: 1.5 ha base plus 0.5 ha clone X gives a variety row of 2.0
                            ' ha, then "Basistyp" 1.5 ha and X 0.5 ha.
                            If S.KlonListe.Count > 1 Then
                                iZ += 1
                                xWS.range("D" & iZ).Value = "Basistyp"
                                xWS.range("G" & iZ).Value = KV.Fläche
                                xWS.range("H" & iZ).Value = "ha"
                            End If
                        Else
                            iZ += 1
                            xWS.range("D" & iZ).Value = KV.Klon.Name
                            xWS.range("G" & iZ).Value = KV.Fläche
                            xWS.range("H" & iZ).Value = "ha"
                        End If
                    Next
                Next


            Next


        End Sub

    End Class
End Namespace
