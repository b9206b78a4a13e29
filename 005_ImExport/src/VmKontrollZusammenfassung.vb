' Builds a modal summary of control readings for the current farm and year. ShowZusammenfassung
' creates one row per displayed entry of the selected crop and fills its eight control slots from
' control bookings. It then opens the window bound to this object. The control values and the crop
' are resolved from fixed keys when the object is constructed. Afterwards a change event from the
' control detail list pushes the changed detail into matching rows, and a double click on the
' selected row raises NeueKontrolle for its entry.
Imports System.Collections.ObjectModel
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.Buchen
Imports Datenmodel.Stuff
Public Class VmKontrollZusammenfassung
    Inherits ViewModelMaster

    Private WithEvents ZuOrListe As BuchungsZuordnungen = DModell.Buchungen.BuchungsZuordnungen
    ''' <summary>
    ''' Declared WithEvents so that MapObjectChanged of this shared detail list reaches
    ''' KoDetailListe_MapObjectChanged.
    ''' </summary>
    Private WithEvents KoDetailListe As KoDetails = KoDetails.Instance(Daten.Instance(0))
    Private WithEvents SBuchungsListe As SammelBuchungen = DModell.Buchungen.Sammelbuchungen
    ''' <summary>
    ''' Carries the entry whose control should be opened; this class only raises it and leaves
    ''' handling to subscribers.
    ''' </summary>
    Public Event NeueKontrolle(value As GrundDaten.Saetze.Satz)

    ''' <summary>
    ''' The eight control values are looked up from fixed numeric keys during construction, so the
    ''' data model must be loaded first. Fields declared without As are Object, so their Id is
    ''' resolved late-bound in both Select Case blocks.
    ''' </summary>
    Private Apfelwickler1 = DModell.Grunddaten.KontrollWerte.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kontrollwerte, 1006, Nothing).Value)
    Private Apfelwickler2 = DModell.Grunddaten.KontrollWerte.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kontrollwerte, 1007, Nothing).Value)
    Dim Triebschorf = DModell.Grunddaten.KontrollWerte.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kontrollwerte, 1001, Nothing).Value)
    Dim Fruchtschorf = DModell.Grunddaten.KontrollWerte.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kontrollwerte, 1003, Nothing).Value)
    Dim Berostung = DModell.Grunddaten.KontrollWerte.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kontrollwerte, 1005, Nothing).Value)
    Dim Regenflecken = DModell.Grunddaten.KontrollWerte.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kontrollwerte, 1004, Nothing).Value)
    Dim Marsonnia = DModell.Grunddaten.KontrollWerte.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kontrollwerte, 1152, Nothing).Value)
    Dim Spinnmilbe = DModell.Grunddaten.KontrollWerte.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kontrollwerte, 1293, Nothing).Value)

    ''' <summary>
    ''' Only entries whose crop is in this one-element list receive a row.
    ''' </summary>
    Dim KListe As New List(Of GrundDaten.Kulturen.Kultur) From {
        DModell.Grunddaten.Kulturen.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kulturen, 401, Nothing).Value)
        }

    Public Sub ShowZusammenfassung()
        Dim Fenster As fwpKontollZusammenfassung
        ' Plots must belong to the current farm and year, be displayed and have a non-null entry
        ' list; ordering by plot number fixes the row order.
        For Each Schlag In From S In DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Erntejahr = DModell.AktuellesJahr AndAlso S.Anzeigen AndAlso S.SatzListe IsNot Nothing Order By S.SchlagNr
            Dim Saetze = From Satz In Schlag.SatzListe Where Satz.Anzeigen AndAlso KListe.Contains(Satz.Kultur) Order By Satz.Name
            ' Sorted by date ascending, so in AddDetails a later booking overwrites an earlier one
            ' for the same control value.
            Dim SBuchungen = (From K In Schlag.BuchungsZuordnungen.Values Where K.Sammelbuchung.Bereich = BuchungsBereich.Kontrolle AndAlso K.Anzeigen AndAlso K.Sammelbuchung.Anzeigen Order By K.Datum).ToList
            For Each Satz In Saetze
                ' Each row is appended to KontrollWerte before its slots are filled; the bound
                ' view shows it immediately.
                Dim V = New VmSatzKoWerte(Me) With {.Satz = Satz, .Schlag = Schlag}
                KontrollWerte.Add(V)
                AddDetails(SBuchungen, V, Satz)
            Next
        Next
        ' The window is built only after all rows exist, and ShowDialog blocks until it is closed.
        Fenster = New fwpKontollZusammenfassung
        Fenster.DataContext = Me
        Fenster.Owner = DModell.MainWindow
        Fenster.ShowDialog()
    End Sub

    Private Sub AddDetails(KoWerte As List(Of BuchungsZuordnung), SKWert As VmSatzKoWerte, Satz As GrundDaten.Saetze.Satz)
        For Each KoWert In KoWerte
            ' An assignment without an entry counts for every entry of its plot. For example, a
            ' plot-wide Triebschorf booking on day 3 followed by an entry-specific one on day 5
            ' leaves the day-5 detail in the slot.
            If KoWert.Satz Is Satz OrElse KoWert.Satz Is Nothing Then
                For Each D In KoWert.Sammelbuchung.Details
                    ' Hidden details and non-control details are skipped; a detail whose Mittel
                    ' matches none of the eight values is ignored.
                    If TypeOf D Is KoDetail AndAlso D.Anzeigen Then
                        Select Case DirectCast(D, KoDetail).Mittel.Id
                            Case Apfelwickler1.Id
                                SKWert.Apfelwickler1 = D
                            Case Apfelwickler2.Id
                                SKWert.Apfelwickler2 = D
                            Case Triebschorf.Id
                                SKWert.Triebschorf = D
                            Case Fruchtschorf.Id
                                SKWert.Fruchtschorf = D
                            Case Berostung.Id
                                SKWert.Berostung = D
                            Case Regenflecken.Id
                                SKWert.Regenflecken = D
                            Case Marsonnia.Id
                                SKWert.Marssonia = D
                            Case Spinnmilbe.Id
                                SKWert.Obstbaummilbe = D
                        End Select
                    End If
                Next
            End If
        Next
    End Sub

    Public Sub OnNewKontrolle(Satz As GrundDaten.Saetze.Satz)
        RaiseEvent NeueKontrolle(Satz)
    End Sub

    Public Property AktuelleKontrollGruppe As VmSatzKoWerte

    ''' <summary>
    ''' With no selected row nothing is raised.
    ''' </summary>
    Public Sub OnDoppelKlick()
        If AktuelleKontrollGruppe IsNot Nothing Then
            OnNewKontrolle(AktuelleKontrollGruppe.Satz)
        End If
    End Sub

    ''' <summary>
    ''' Only this path updates existing rows after the window is open; rows are matched by their
    ''' entry reference.
    ''' </summary>
    Private Sub KoDetailListe_MapObjectChanged(Detail As Buchen.BuchungsDetailElementMaster) Handles KoDetailListe.MapObjectChanged
        Dim KoDetail = DirectCast(Detail, KoDetail)
        Dim SB = DModell.Buchungen.Sammelbuchungen.GetElement(Detail.Sammelbuchung.Id)
        For Each ZuOr In KoDetail.Sammelbuchung.Zuordnungen
            ' Assignments whose entry has no row are skipped.
            Dim KGruppe = KontrollWerte.FirstOrDefault(Function(K) K.Satz Is ZuOr.Satz)
            If Not KGruppe Is Nothing Then
                Select Case Detail.Mittel.Id
                    Case Apfelwickler1.Id
                        KGruppe.Apfelwickler1 = KoDetail
                        ' Raised by hand so bound cells refresh, since the slot is assigned
                        ' directly.
                        KGruppe.OnPropertyChanged(NameOf(KGruppe.Apfelwickler1))
                    Case Apfelwickler2.Id
                        KGruppe.Apfelwickler2 = KoDetail
                        KGruppe.OnPropertyChanged(NameOf(KGruppe.Apfelwickler2))
                    Case Triebschorf.Id
                        KGruppe.Triebschorf = KoDetail
                        KGruppe.OnPropertyChanged(NameOf(KGruppe.Triebschorf))
                    Case Fruchtschorf.Id
                        KGruppe.Fruchtschorf = KoDetail
                        KGruppe.OnPropertyChanged(NameOf(KGruppe.Fruchtschorf))
                    Case Berostung.Id
                        KGruppe.Berostung = KoDetail
                        KGruppe.OnPropertyChanged(NameOf(KGruppe.Berostung))
                    Case Regenflecken.Id
                        KGruppe.Regenflecken = KoDetail
                        KGruppe.OnPropertyChanged(NameOf(KGruppe.Regenflecken))
                    Case Marsonnia.Id
                        KGruppe.Marssonia = KoDetail
                        KGruppe.OnPropertyChanged(NameOf(KGruppe.Marssonia))
                    Case Spinnmilbe.Id
                        KGruppe.Obstbaummilbe = KoDetail
                        KGruppe.OnPropertyChanged(NameOf(KGruppe.Obstbaummilbe))
                End Select
            End If
        Next
    End Sub


    ''' <summary>
    ''' Rows for the window; it is appended to and not cleared here.
    ''' </summary>
    Public Property KontrollWerte As New ObservableCollection(Of VmSatzKoWerte)

    ''' <summary>
    ''' Initializers run in declaration order, so KontrollWerte exists before this view wraps it;
    ''' replacing KontrollWerte later would leave the view on the old collection.
    ''' </summary>
    Public Property KontrollView As New ListCollectionView(KontrollWerte)

End Class
