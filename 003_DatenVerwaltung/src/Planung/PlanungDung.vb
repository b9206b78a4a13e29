' Builds the fertilization overview for the current year and farm. DatenLaden selects the visible
' plots and wraps each one in a VmSchlag that holds one VmSatzDung per Satz. It then attaches
' every live mineral or organic fertilizer booking to the matching Satz as a VmDungMittel and
' calls Bewerten so the nutrient totals can be read. GetControl loads this data and fills the crop
' filter list, and Show puts that control in a modal window.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports DatenVerwaltung.DataGridFactory
Imports Datenmodel
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Kulturen
Imports Datenmodel.GrundDaten.Saetze
Imports Datenmodel.Buchen
Imports Datenmodel.Betriebsmittel
Imports System.Windows.Controls

Namespace Planung
Public Class PlanungDung
    Inherits PlanungMaster

    Public Sub New()
        MyBase.New()
    End Sub


    ''' <summary>
    ''' The window is owned by the main window, and ShowDialog blocks until the user closes it.
    ''' </summary>
    Public Overrides Sub Show()
        MyBase.Show()
        Dim Fenster As New fwpContainerWindow With {.Title = "Düngung im Überblick"}
        Fenster.ChildContainer.Children.Add(GetControl())
        Fenster.Owner = DModell.MainWindow
        Fenster.ShowDialog()
    End Sub

    ''' <summary>
    ''' DatenLaden runs first so that the sorting and grouping below work on freshly loaded plots.
    ''' </summary>
    Public Overrides Function GetControl() As UserControl
        Dim ucContainer As New ucDungPlanung
        DatenLaden()
        SchlagView.SortDescriptions.Add(New SortDescription("Schlag.SchlagNr", ListSortDirection.Ascending))
        Dim GruppierteSchlaege = From S As VmSchlag In SchlagView
                                 Order By S.Schlag.Hauptkultur.Name
                                 Group By Hauptkultur = S.Schlag.Hauptkultur Into Group
        ' A placeholder crop named [ALLE] with no backing data goes first in KulturListe and
        ' becomes the current selection. Each distinct main crop of the loaded plots follows in
        ' name order.
        AktuelleKultur = New Datenmodel.GrundDaten.Kulturen.Kultur(Nothing) With {.Name = "[ALLE]"}
        KulturListe.Add(AktuelleKultur)
        For Each G In GruppierteSchlaege
            KulturListe.Add(G.Hauptkultur)
        Next

        ucContainer.DataContext = Me
        Return ucContainer

    End Function

    ''' <summary>
    ''' Plant protection entries are ignored in the fertilization view, so this override does
    ''' nothing.
    ''' </summary>
    Protected Friend Overrides Sub AddPlanPS(PSM As PsMittel, VSatz As VmSatzPS, ZO As BuchungsZuordnung)

    End Sub

    ''' <summary>
    ''' Only plots of the current harvest year are kept, and only those whose Betrieb is the very
    ''' same object as the current farm. Each must also be marked Anzeigen and have a crop category
    ''' key other than "X".
    ''' </summary>
    Protected Friend Overrides Sub DatenLaden()
        SchlagListe.Clear()
        DungGeladen = True
        Dim AktiveSchlaege = From S In DModell.Grunddaten.Schlaege.SchlagListe.Values
                             Where S.Erntejahr = DModell.AktuellesJahr AndAlso
                                        S.Betrieb Is DModell.AktuellerBetrieb AndAlso
                                        S.Anzeigen AndAlso S.Hauptkultur.Kulturgruppe.KulturKategorie.Key <> "X"
        For Each S In AktiveSchlaege
            Dim SchlagDaten As New VmSchlag With {.Schlag = S}
            ' Plots grown in sets with a non-empty list get one row per Satz. Any other plot gets
            ' a single new Satz linked to it, which Bewerten later treats as plot-level because it
            ' has no Id.
            If S.Satzanbau AndAlso S.SatzListe IsNot Nothing AndAlso S.SatzListe.Count > 0 Then
                For Each Satz In S.SatzListe
                    SchlagDaten.SatzListe.Add(New VmSatzDung With {.Satz = Satz})
                Next
            Else
                Dim neueSatz As New Satz(Nothing) With {.Schlag = S}
                Dim neuerVSatz As New VmSatzDung With {.Satz = neueSatz}
                SchlagDaten.SatzListe.Add(neuerVSatz)
            End If

            For Each ZOrdG In S.BuchungsZuordnungen.Values
                ' ist noch nicht sortiert
                Dim ZOrd = ZOrdG
                If Not ZOrdG.geloescht Then
                    For Each BD In ZOrdG.Sammelbuchung.Details
                        ' Deleted details are skipped, and so is any product that is neither a
                        ' mineral nor an organic fertilizer.
                        If Not BD.geloescht AndAlso (TypeOf BD.Mittel Is MineralDuenger Or TypeOf BD.Mittel Is WirtschaftsDuenger) Then
                            If S.Satzanbau AndAlso S.SatzListe IsNot Nothing AndAlso S.SatzListe.Count > 0 _
                                Then
                                ' An assignment without a Satz is copied in full to every Satz.
                                ' With three sets and a detail of 40, each set gets its own entry
                                ' of 40, so the amount is not divided.
                                If ZOrdG.Satz Is Nothing Then
                                    For Each Satz As VmSatzDung In SchlagDaten.SatzListe
                                        AddDung(Satz, BD.Mittel, BD.Menge, ZOrd)
                                    Next
                                Else
                                    ' The match is by reference. If the assigned Satz is not in
                                    ' this plot's list, the detail is dropped.
                                    Dim Satz As VmSatzDung = SchlagDaten.SatzListe.FirstOrDefault(Function(Sx) Sx.Satz Is ZOrd.Satz)
                                    If Satz IsNot Nothing Then
                                        AddDung(Satz, BD.Mittel, BD.Menge, ZOrd)
                                    End If
                                End If
                            Else
                                ' Plots that are not grown in sets always have exactly one row, so
                                ' index 0 is that row.
                                Dim Satz As VmSatzDung = SchlagDaten.SatzListe(0)
                                AddDung(Satz, BD.Mittel, BD.Menge, ZOrd)
                            End If
                        End If
                    Next
                End If
            Next
            ' Bewerten runs only after all details are attached, and the nutrient properties
            ' depend on it having run.
            For Each SatzZ As SatzMaster In SchlagDaten.SatzListe
                SatzZ.Bewerten()
            Next
            SchlagListe.Add(SchlagDaten)

        Next

    End Sub

    Protected Friend Overrides Sub AddDung(Satz As VmSatzDung, Mittel As BetriebsmittelElementMaster, Menge As Double,
                                           ZOrd As BuchungsZuordnung)
        Satz.DungMittel.Add(New VmDungMittel(Mittel, Menge, ZOrd))
    End Sub

End Class

''' <summary>
''' Holds one fertilizer line for a Satz. Bewertung and Hinweis are not set by this code.
''' </summary>
Public Class VmDungMittel

    Property Mittel As BetriebsmittelElementMaster
    Property Menge As Double
    Property Zuordnung As BuchungsZuordnung
    Property Bewertung As Integer
    Property Hinweis As String

    ''' <summary>
    ''' Anything that is not a WirtschaftsDuenger is counted as mineral in MDzahl.
    ''' </summary>
    ReadOnly Property IstWD As Boolean
        Get
            Return TypeOf Mittel Is WirtschaftsDuenger
        End Get
    End Property

    Public Sub New(Mittel As BetriebsmittelElementMaster, Menge As Double, Zuordnung As BuchungsZuordnung)
        Me.Menge = Menge
        Me.Mittel = Mittel
        Me.Zuordnung = Zuordnung
    End Sub
End Class
Public Class VmSatzDung
    Inherits SatzMaster
    ' Die Werte Nsaldo etc. werden nur zur Sortierung benötigt, da die OrganischeDüngung für die Düngung vor dem Satz errechnet wird

    Property DungMittel As New ObservableCollection(Of VmDungMittel)


    Public Overrides ReadOnly Property GesamtZahl As Integer
        Get
            Return DungMittel.Count
        End Get
    End Property

    ''' <summary>
    ''' Duengung holds the recorded fertilization and DPlanung the planned one. Both are Nothing
    ''' until Bewerten has run.
    ''' </summary>
    Property Duengung As DuengeInformationen
    Property DPlanung As DuengeInformationen

    ReadOnly Property IstWeide As Boolean
        Get
            Return Duengung.WeideNges > 0
        End Get
    End Property

    ''' <summary>
    ''' A Satz without an Id takes its values from its plot, and a saved Satz takes its own values.
    ''' </summary>
    Public Overrides Sub Bewerten()
        If Satz.Id Is Nothing Then
            Duengung = Satz.Schlag.DuengeInfo
            DPlanung = Satz.Schlag.GetDungInfos(2)
        Else
            Duengung = Satz.DuengeInfo
            DPlanung = Satz.GetDungInfos(2)
        End If
    End Sub

    ''' <summary>
    ''' Each nutrient figure adds the recorded and planned values. For example, MdN of 50 and 30
    ''' gives an Nmd of 80.
    ''' </summary>
    ReadOnly Property Nmd As Double
        Get
            Return Duengung.MdN + DPlanung.MdN
        End Get
    End Property

    ReadOnly Property Pmd As Double
        Get
            Return Duengung.MdP + DPlanung.MdP
        End Get
    End Property

    ReadOnly Property Kmd As Double
        Get
            Return Duengung.MdK + DPlanung.MdK
        End Get
    End Property
    ReadOnly Property NOrgGes As Double
        Get
            Return Duengung.WdNges + DPlanung.WdNges
        End Get
    End Property

    ReadOnly Property Nwd As Double
        Get
            Return Duengung.WdNver + DPlanung.WdNver
        End Get
    End Property

    ReadOnly Property Pwd As Double
        Get
            Return Duengung.WdP + DPlanung.WdP
        End Get
    End Property

    ReadOnly Property Kwd As Double
        Get
            Return Duengung.WdK + DPlanung.WdK
        End Get
    End Property

    ReadOnly Property NGes As Double
        Get
            Return Duengung.SummeN + DPlanung.SummeN
        End Get
    End Property

    ReadOnly Property PGes As Double
        Get
            Return Duengung.SummeP + DPlanung.SummeP
        End Get
    End Property

    ReadOnly Property KGes As Double
        Get
            Return Duengung.SummeK + DPlanung.SummeK
        End Get
    End Property
    ''' <summary>
    ''' The balance is the total nitrogen minus the requirement, for example 120 + 40 − 180 = −20.
    ''' It is Nothing when no BedarfsWert exists, which makes the value usable for sorting.
    ''' </summary>
    ReadOnly Property Nsaldo As Double?
        Get
            If Duengung.BedarfsWert IsNot Nothing Then
                Return Duengung.SummeN + DPlanung.SummeN - Duengung.BedarfsWert.NBedarf
            Else
                Return Nothing
            End If
        End Get
    End Property

    ReadOnly Property Psaldo As Double?
        Get
            If Duengung.BedarfsWert IsNot Nothing Then
                ' The check is on BedarfsWert, but the requirement that is subtracted comes from
                ' Duengung.PBedarf.
                Return Duengung.SummeP + DPlanung.SummeP - Duengung.PBedarf
            Else
                Return Nothing
            End If
        End Get
    End Property

    ReadOnly Property Ksaldo As Double?
        Get
            If Duengung.BedarfsWert IsNot Nothing Then
                Return Duengung.SummeK + DPlanung.SummeK - Duengung.KBedarf
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' WDzahl and MDzahl together always equal GesamtZahl.
    ''' </summary>
    ReadOnly Property WDzahl As Integer
        Get
            Return DungMittel.Where(Function(D) D.IstWD).Count
        End Get
    End Property

    ReadOnly Property MDzahl As Integer
        Get
            Return DungMittel.Where(Function(D) Not D.IstWD).Count
        End Get
    End Property


End Class
End Namespace
