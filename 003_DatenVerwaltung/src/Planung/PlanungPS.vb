' Turns the current year's fields into plant-protection view models and rates each planned product
' application against its allowed number of uses. DatenLaden filters the fields and wraps each one
' in a VmSchlag with one VmSatzPS per set. It sends every valid plant-protection detail of the
' field's booking assignments either to AddPlanPS (planned bookings) or to AddPS (all other
' statuses), then rates each set before adding the field to SchlagListe. GetControl loads the
' data, sorts the view, builds the crop filter list and binds the control to this instance, and
' Show hosts that control in a modal window. VmMittelPlanung.Bewerten works out the application
' count, quantity, active-ingredient totals and restrictions for one planned product.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Controls
Imports Datenmodel
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Buchen
Imports Datenmodel.Buchen.Sammelbuchung
Imports Datenmodel.GrundDaten.Kulturen
Imports Datenmodel.GrundDaten.PSWirkstoffe
Imports Datenmodel.GrundDaten.Saetze
Imports Datenmodel.GrundDaten.Schlaege
Imports Datenmodel.Stammdaten.Bodenarten
Imports Datenmodel.Stammdaten.PSAuflagen
Imports ImExport

Namespace Planung
    Public Class PlanungPS : Inherits PlanungMaster


        ''' <summary>
        ''' Rebuilds SchlagListe from scratch on each call. It takes only fields of the current year
        ''' and farm that are marked for display and whose main crop category key is not "X".
        ''' </summary>
        Protected Friend Overrides Sub DatenLaden()
            Dim SL = From S As Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values
                     Where S.Erntejahr = DModell.AktuellesJahr AndAlso
                 S.Betrieb Is DModell.AktuellerBetrieb AndAlso
                   S.Anzeigen AndAlso S.Hauptkultur.Kulturgruppe.KulturKategorie.Key <> "X"
            SchlagListe.Clear()
            PSGeladen = True
            For Each S In SL
                Dim VmS As New VmSchlag With {.Schlag = S}
                ' With set cultivation, each existing Satz gets its own view model. Otherwise a
                ' new Satz linked to the field is created, so every field has at least one target
                ' set at index 0, which the branches below rely on.
                If S.Satzanbau AndAlso S.SatzListe IsNot Nothing AndAlso S.SatzListe.Count > 0 Then
                    For Each SA In S.SatzListe
                        Dim VmSatz As New VmSatzPS With {.Satz = SA}
                        VmS.SatzListe.Add(VmSatz)
                    Next
                Else
                    Dim SA As New Satz(DModell.Grunddaten.SatzDaten) With {.Schlag = S}
                    Dim VmSatz As New VmSatzPS With {.Satz = SA}
                    VmS.SatzListe.Add(VmSatz)
                End If

                ' Skips deleted assignments, assignments without collective booking details,
                ' deleted details and details whose product is not a PsMittel. An assignment
                ' without a Satz goes to every set, one with a Satz goes only to the matching set
                ' (and is dropped if none matches), and fields without sets use index 0.
                For Each ZO In S.BuchungsZuordnungen.Values
                    If ZO.geloescht = False AndAlso ZO.Sammelbuchung?.Details IsNot Nothing Then
                        For Each D In ZO.Sammelbuchung.Details
                            If D.geloescht = False AndAlso D.Mittel IsNot Nothing AndAlso TypeOf D.Mittel Is PsMittel Then
                                ' Planned bookings become individual planning entries; any other
                                ' status is merged per product by AddPS.
                                If ZO.Sammelbuchung.Status = BuchungsStatus.Planung Then
                                    If S.Satzanbau AndAlso S.SatzListe IsNot Nothing AndAlso S.SatzListe.Count > 0 Then
                                        If ZO.Satz Is Nothing Then
                                            For Each Sx In VmS.SatzListe
                                                AddPlanPS(D.Mittel, Sx, ZO)
                                            Next
                                        Else
                                            Dim ZielSatz = VmS.SatzListe.FirstOrDefault(Function(Sx) Sx.Satz Is ZO.Satz)
                                            If ZielSatz IsNot Nothing Then AddPlanPS(D.Mittel, ZielSatz, ZO)
                                        End If
                                    Else
                                        Dim ZielSatz = VmS.SatzListe(0)
                                        AddPlanPS(D.Mittel, ZielSatz, ZO)
                                    End If
                                Else
                                    If S.Satzanbau AndAlso S.SatzListe IsNot Nothing AndAlso S.SatzListe.Count > 0 Then
                                        If ZO.Satz Is Nothing Then
                                            For Each Sx In VmS.SatzListe
                                                AddPS(D.Mittel, Sx, ZO)
                                            Next
                                        Else
                                            Dim ZielSatz = VmS.SatzListe.FirstOrDefault(Function(Sx) Sx.Satz Is ZO.Satz)
                                            If ZielSatz IsNot Nothing Then AddPS(D.Mittel, ZielSatz, ZO)
                                        End If
                                    Else
                                        Dim ZielSatz = VmS.SatzListe(0)
                                        AddPS(D.Mittel, ZielSatz, ZO)
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
                ' Sets are rated only after every assignment of the field has been distributed to
                ' them.
                For Each Sx In VmS.SatzListe
                    DirectCast(Sx, VmSatzPS).Bewerten()
                Next
                SchlagListe.Add(VmS)
            Next

        End Sub

        Public Overrides Function GetControl() As UserControl
            Dim A As New ucPSPlanung
            Me.DatenLaden()
            SchlagView.SortDescriptions.Add(New SortDescription("Schlag.SchlagNr", ListSortDirection.Ascending))
            Dim GLS = From S As VmSchlag In SchlagView
                      Order By S.Schlag.Hauptkultur.Name
                      Group By S.Schlag.Hauptkultur Into Group
            ' The "[ALLE]" entry has no data reference and is put first in KulturListe as the
            ' initial AktuelleKultur, followed by each distinct main crop in name order.
            AktuelleKultur = New GrundDaten.Kulturen.Kultur(Nothing) With {.Name = "[ALLE]"}
            KulturListe.Add(Me.AktuelleKultur)
            For Each S In GLS
                Me.KulturListe.Add(S.Hauptkultur)
            Next
            A.DataContext = Me
            Return A
        End Function
        ''' <summary>
        ''' Merges by product: a set holds at most one VmPSMittel per PsMittel (matched by
        ''' reference), and each further assignment using it is appended to that entry's
        ''' Zuodrnungen.
        ''' </summary>
        Private Sub AddPS(PSM As PsMittel, VSatz As VmSatzPS, ZO As BuchungsZuordnung)
            Dim VMM = VSatz.PSMittel.FirstOrDefault(Function(P) P.PSMittel Is PSM)
            If VMM Is Nothing Then
                VMM = New VmPSMittel With {.PSMittel = PSM}
                VSatz.PSMittel.Add(VMM)
            End If
            VMM.Zuodrnungen.Add(ZO)
        End Sub

        ''' <summary>
        ''' Unlike AddPS, nothing is merged, so two planned bookings of the same product give two
        ''' separate entries.
        ''' </summary>
        Protected Friend Overrides Sub AddPlanPS(PSM As PsMittel, VSatz As VmSatzPS, ZO As BuchungsZuordnung)
            Dim VMM As New VmMittelPlanung With {.PSMittel = PSM, .Zuordnung = ZO}
            VSatz.Planungen.Add(VMM)
        End Sub

        Protected Friend Overrides Sub AddDung(Satz As VmSatzDung, Mittel As BetriebsmittelElementMaster, Menge As Double, ZOrd As BuchungsZuordnung)

        End Sub

        ''' <summary>
        ''' ShowDialog blocks until the window closes; as the owner, the main window keeps it on
        ''' top.
        ''' </summary>
        Public Overrides Sub Show()
            MyBase.Show()

            Dim W As New fwpContainerWindow
            W.Title = "Pflanzenschutz im Überblick"
            W.ChildContainer.Children.Add(GetControl())
            W.Owner = DModell.MainWindow
            W.ShowDialog()

        End Sub

        Public Sub New()

        End Sub
    End Class


End Namespace

Namespace Planung
    Public Class VmBuchung

        Public Property Datum As Date
        Public Property Details As New List(Of VmBuDetail)

    End Class

    Public Class VmBuDetail

        Public Property RefMittel As PsMittel
        Public Property Detail As BuchungsDetailElementMaster
        ''' <summary>
        ''' Compares by reference, so this is True only when the detail uses the very same PsMittel
        ''' object.
        ''' </summary>
        Public ReadOnly Property IstRefMittel As Boolean
            Get
                Return RefMittel Is Detail.Mittel
            End Get
        End Property
        Public Property TF As Double
    End Class


    Public Class VmMittelPlanung
        Public Property PSMittel As PsMittel
        Public Property Zuordnung As BuchungsZuordnung
        ''' <summary>
        ''' Total active-ingredient amount per PSwirkstoff, cleared and rebuilt on each Bewerten
        ''' call.
        ''' </summary>
        Friend WSmap As New Dictionary(Of PSwirkstoff, Double)
        ''' <summary>
        ''' BestandGebucht is the count already booked, and this planning's area share is added to
        ''' it.
        ''' </summary>
        Public Function Bewerten(BestandGebucht As Double) As Double
            Anzahl = 0
            WSmap.Clear()
            Dim SumGaben As Double
            Dim Faktor As Double
            Dim Waufl As New List(Of PSAuflage)
            ' Restrictions are collected without duplicates from the product and from both
            ' indications of each matching detail.
            For Each A In PSMittel.Auflagen
                If Waufl.Contains(A.PSAuflage) = False Then Waufl.Add(A.PSAuflage)
            Next
            For Each De In Zuordnung.Sammelbuchung.Details
                If De.Mittel Is PSMittel Then
                    Dim PsD = TryCast(De, PsDetail)
                    If PsD IsNot Nothing AndAlso PsD.Ind1 IsNot Nothing Then
                        ' MaxAnzahl keeps the largest MaxAnwendung of the first indications and is
                        ' not reset here, so it can only grow across repeated calls.
                        If MaxAnzahl < PsD.Ind1.MaxAnwendung Then MaxAnzahl = PsD.Ind1.MaxAnwendung
                        For Each A In PsD.Ind1.Auflagen
                            If Waufl.Contains(A.PSAuflage) = False Then Waufl.Add(A.PSAuflage)
                        Next
                    End If
                    If PsD.Ind2 IsNot Nothing Then
                        For Each A In PsD.Ind2.Auflagen
                            If Waufl.Contains(A.PSAuflage) = False Then Waufl.Add(A.PSAuflage)
                        Next
                    End If
                    ' Quantities scale by the assignment's Faktor. Each ingredient adds its
                    ' content times GrundMenge, so content 0.5, GrundMenge 2 and Faktor 1 add 1.0,
                    ' and TryGetValue leaves Bisher at 0 for an ingredient that is new.
                    SumGaben += De.Menge * Zuordnung.Faktor
                    Dim PSM = TryCast(De.Mittel, PsMittel)
                    For Each WS In PSM.WirkstoffListe
                        Dim Bisher As Double = 0
                        WSmap.TryGetValue(WS.Wirkstoff, Bisher)
                        WSmap(WS.Wirkstoff) = Bisher + WS.Menge * De.GrundMenge * Zuordnung.Faktor
                    Next
                End If
            Next

            ' Faktor is the treated share of the set or field area, so Einsatzflaeche 2.5 on a
            ' Flaeche of 5 gives 0.5. A zero area makes it infinite or NaN.
            If Zuordnung.Satz Is Nothing Then
                Faktor = Zuordnung.Einsatzflaeche / Zuordnung.Schlag.Flaeche
            Else
                Faktor = Zuordnung.Einsatzflaeche / Zuordnung.Satz.Flaeche
            End If


            ' Anzahl was reset to 0 above, so it equals Faktor plus BestandGebucht: 1 booked use
            ' and Faktor 0.5 give 1.5.
            Anzahl += Faktor + BestandGebucht
            Menge = SumGaben * Faktor

            ' Bewertung is 0 without a known maximum, and otherwise 1 below, 2 at or 3 above the
            ' limit, using Anzahl rounded to one decimal. For example, 1.5 against a MaxAnzahl of
            ' 2 gives 1, while 1.98 rounds to 2.0 and gives 2.
            If MaxAnzahl = 0 Then
                Bewertung = 0
            ElseIf Math.Round(Anzahl, 1) < MaxAnzahl Then
                Bewertung = 1
            ElseIf Math.Round(Anzahl, 1) = MaxAnzahl Then
                Bewertung = 2
            Else
                Bewertung = 3
            End If
            ' Each restriction is wrapped with this product as its only member before the
            ' assignment resolves them into Auflagen.
            Dim AUfl As New ObservableCollection(Of AuflagenDetail)
            For Each W In Waufl
                AUfl.Add(New AuflagenDetail With {.Auflage = W, .MittelListe = New List(Of PsMittel) From {Me.PSMittel}})
            Next
            Auflagen = Zuordnung.AuflagenErmitteln(AUfl)

            Return Anzahl
        End Function
        Public Property Status = BuchungsStatus.Planung
        Public Property Bewertung As Integer
        Public Property Anzahl As Double
        Public Property MaxAnzahl As Integer

        Public Property Menge As Double
        Public Property Auflagen As ObservableCollection(Of AuflagenDetail)
    End Class

End Namespace
