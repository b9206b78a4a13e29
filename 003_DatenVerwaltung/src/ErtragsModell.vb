' Builds the yield model for the current company and harvest year and shows it in a modal window.
' It makes one entry per crop from that year's fields and sets, and gives each entry six
' previous-year values. The constructor fills ErtragsListe through ModellErstellen, which passes
' each crop group to KulturEintragen, and the control returned by GetControl binds to this object.
' Speichern writes the per-year "use previous year" choices back into the five Vorjahr flags,
' saves changed records and closes the window that Show opened. Every query filters by DModell's
' current company and year.
Imports System.Windows.Controls
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.JahresErtragsModelle
Public Class ErtragsModell
    Inherits DatenViewMaster
    Private fLeer As New fwpContainerWindow
    ''' <summary>
    ''' A new window is created on each call, and ShowDialog blocks until the window is closed, for
    ''' example by Close at the end of Speichern.
    ''' </summary>
    Public Overrides Sub Show()
        MyBase.Show()
        fLeer = New fwpContainerWindow
        fLeer.Owner = DModell.MainWindow
        fLeer.Content = GetControl()
        fLeer.Title = "Ertragsmodell"

        fLeer.ShowDialog()
    End Sub
    Public Overrides Function GetControl() As System.Windows.Controls.UserControl
        Dim uc As New ucErtraege
        ' Binding to this instance lets the markup reach ErtragsListe and ErtagsView.
        uc.DataContext = Me
        Return uc
    End Function
    Public Property ErtragsListe As New List(Of vmKulturJahresModell)
    Public Sub New()
        MyBase.New
        ModellErstellen()
    End Sub
    ''' <summary>
    ''' Initializers run in declaration order after MyBase.New and before ModellErstellen, so this
    ''' view wraps the list declared above, which is the same instance the constructor then fills.
    ''' </summary>
    Public Property ErtagsView As New ListCollectionView(ErtragsListe)
    Public Overrides Sub Speichern()
        For Each m In ErtragsListe

            ' Each flag comes from VerwendeVorjahr on the entry for that year, and a year with no
            ' entry yields True. The sixth previous year has no flag.
            m.JahresModell.Vorjahr1 = VorJahrVWlesen(DModell.AktuellesJahr - 1, m.VorJahresListe)
            m.JahresModell.Vorjahr2 = VorJahrVWlesen(DModell.AktuellesJahr - 2, m.VorJahresListe)
            m.JahresModell.Vorjahr3 = VorJahrVWlesen(DModell.AktuellesJahr - 3, m.VorJahresListe)
            m.JahresModell.Vorjahr4 = VorJahrVWlesen(DModell.AktuellesJahr - 4, m.VorJahresListe)
            m.JahresModell.Vorjahr5 = VorJahrVWlesen(DModell.AktuellesJahr - 5, m.VorJahresListe)
            ' Only changed records are saved, and the previous-year records are checked one by
            ' one.
            If m.Verändert Then m.JahresModell.Speichern(True, True, Nothing)
            For Each j In m.VorJahresListe
                If j.Verändert Then j.KulturErtrag.Speichern(True, True, Nothing)
            Next
        Next
        Close()
    End Sub
    Friend Sub Close()
        If fLeer Is Nothing Then Exit Sub
        fLeer.Close()
    End Sub
    ''' <summary>
    ''' The crop is matched by reference, and a crop with no entry for the current year gives 0.
    ''' </summary>
    Public Function GetKulturErtag(Kultur As Datenmodel.GrundDaten.Kulturen.Kultur) As Double
        Dim emod = ErtragsListe.FirstOrDefault(Function(k) k.Kultur Is Kultur)

        If emod IsNot Nothing Then
            Return emod.GetErtrag
        End If
        Return 0
    End Function
    Public Sub ModellErstellen()

        ' zuerst die Grunddaten der Schläge einlesen
        Dim ListeS = DModell.Grunddaten.Schlaege.SchlagListe.Values
        ' Fields that have sets are left out here because their sets are read by the second query.
        ' For example, two shown wheat fields of 3 and 2 area units give one group with Flaeche 5
        ' and Anzahl 2.
        Dim SchlagGruppe = From S In ListeS Where S.Anzeigen _
                                            AndAlso S.Betrieb Is DModell.AktuellerBetrieb _
                                            AndAlso S.Erntejahr = DModell.AktuellesJahr _
                                            AndAlso S.Hauptkultur IsNot Nothing _
                                            AndAlso (S.SatzListe Is Nothing OrElse S.SatzListe.Count <= 0) Group By Hauptkultur = S.Hauptkultur _
                                            Into Ku = Group, Flaeche = Sum(S.Flaeche), Anzahl = Count()
                             Order By Hauptkultur.Name

        For Each sg In SchlagGruppe

            ' Container crops get no entry from fields.
            If sg.Hauptkultur.IstContainer Then Continue For

            KulturEintragen(sg.Hauptkultur, DModell.AktuellesJahr, sg.Flaeche, sg.Anzahl)
        Next

        ' jetzt alle Saetze einlesen
        Dim Listesa = DModell.Grunddaten.SatzDaten.SatzListe.Values
        ' Sets are grouped by their own crop, and KulturEintragen adds them into an existing
        ' entry. A 1-unit wheat set would raise the example above to Flaeche 6 and Anzahl 3.
        Dim SatzGruppe = From Satz In Listesa Where Satz.Schlag IsNot Nothing AndAlso Satz.Schlag.Erntejahr = DModell.AktuellesJahr _
                                                       AndAlso Satz.Schlag.Betrieb Is DModell.AktuellerBetrieb _
                                                       And Satz.Anzeigen _
                                                       Group By Kultur = Satz.Kultur Into Ku = Group, Flaeche = Sum(Satz.Flaeche), Anzahl = Count()

        For Each sg In SatzGruppe
            KulturEintragen(sg.Kultur, DModell.AktuellesJahr, sg.Flaeche, sg.Anzahl)
        Next

        ' Evaluation runs only after all merging, because merges change area and count after an
        ' entry is created.
        For Each em In ErtragsListe
            em.NeuBewerten()
        Next

    End Sub
    ''' <summary>
    ''' For a new crop this builds the whole entry. For a crop already listed, it only adds area and
    ''' count, and the previous years stay as they were.
    ''' </summary>
    Private Sub KulturEintragen(Kultur As Datenmodel.GrundDaten.Kulturen.Kultur, Jahr As Integer, Fläche As Double, Anzahl As Integer)
        ' zuerst die Kultur raussuchen
        Dim ListeSl = DModell.Grunddaten.Schlaege.SchlagListe.Values
        Dim emod = ErtragsListe.FirstOrDefault(Function(k) k.Kultur Is Kultur)
        Dim Jw As JahresErtragsModelle.JahresErtragsModell
        If emod Is Nothing Then
            emod = New vmKulturJahresModell With {.Anzahl = Anzahl, .Flaeche = Fläche, .Kultur = Kultur, .Jahr = Jahr}
            ' Edits go to the object returned by Clone, and that object is what Speichern later
            ' saves.
            Jw = (From JM In DModell.Grunddaten.JahresErtagsModell.JahresModellListe.Values Where JM.Betrieb Is DModell.AktuellerBetrieb AndAlso JM.Kultur Is Kultur AndAlso JM.Jahr = Jahr).FirstOrDefault
            If Jw Is Nothing Then

                emod.JahresModell = New JahresErtragsModelle.JahresErtragsModell(DModell.Grunddaten.JahresErtagsModell) With {.Betrieb = DModell.AktuellerBetrieb, .Jahr = Jahr, .Kultur = Kultur}
            Else
                emod.JahresModell = CType(Jw.Clone(Nothing), JahresErtragsModelle.JahresErtragsModell)
            End If
            Dim lastJW As vmJahresWert = Nothing
            'jetzt die Vorjahre machen
            For i As Integer = 1 To 6
                ' Six years are built. The sixth serves only as VorJahresDaten for the fifth.
                Dim JahresWert As New vmJahresWert

                ' Any change to a year's value re-evaluates the whole crop entry.
                AddHandler JahresWert.Ertragswert, AddressOf emod.NeuBewerten
                ' Previous-year fields are matched by main crop only, whether or not they have
                ' sets.
                Dim vAnzahl As Integer = (From S In ListeSl Where S.Anzeigen _
                            AndAlso S.Betrieb Is DModell.AktuellerBetrieb _
                            AndAlso S.Erntejahr = DModell.AktuellesJahr - i _
                            AndAlso S.Hauptkultur Is Kultur).Count

                If vAnzahl > 0 Then
                    JahresWert.Anzahl = vAnzahl
                    JahresWert.Flaeche = (From S In ListeSl Where S.Anzeigen _
                                                                AndAlso S.Betrieb Is DModell.AktuellerBetrieb _
                                                                AndAlso S.Erntejahr = DModell.AktuellesJahr - i _
                                                                AndAlso S.Hauptkultur Is Kultur).Sum(Function(S) S.Flaeche)
                    ' This gives an area-weighted yield. Fields of 4 and 6 with RealErtragSchlag
                    ' 300 and 500 give 800 / 10 = 80. With no fields, Anzahl, Flaeche and
                    ' DokuErtrag keep their defaults.
                    JahresWert.DokuErtrag = (From S In ListeSl Where S.Anzeigen _
                                                                AndAlso S.Betrieb Is DModell.AktuellerBetrieb _
                                                                AndAlso S.Erntejahr = DModell.AktuellesJahr - i _
                                                                AndAlso S.Hauptkultur Is Kultur).Sum(Function(S) S.RealErtragSchlag) / JahresWert.Flaeche
                End If
                Dim kuErtrag = DModell.Grunddaten.KulturJahresErtrag.ErtragsListe.Values.FirstOrDefault(Function(KE) KE.Betrieb Is DModell.AktuellerBetrieb _
                                                                                                     AndAlso KE.Jahr = DModell.AktuellesJahr - i _
                                                                                                     AndAlso KE.Kultur Is Kultur)

                If kuErtrag Is Nothing Then
                    ' Jahr is always the current year here, so Jahr - i equals the lookup year,
                    ' and VorjahrVWschreiben and VorJahrVWlesen can find this record by year.
                    JahresWert.KulturErtrag = New Datenmodel.GrundDaten.KulturJahesErtraege.KulturJahresErtrag(
                            DModell.Grunddaten.KulturJahresErtrag) With {.Betrieb = DModell.AktuellerBetrieb,
                                                                         .Kultur = Kultur,
                                                                         .Jahr = Jahr - i}

                Else
                    JahresWert.KulturErtrag = CType(kuErtrag.Clone(Nothing), Datenmodel.GrundDaten.KulturJahesErtraege.KulturJahresErtrag)
                End If
                emod.VorJahresListe.Add(JahresWert)
                ' Each year points to the year before it, so one year's value can read its
                ' predecessor.
                If lastJW IsNot Nothing Then lastJW.VorJahresDaten = JahresWert
                lastJW = JahresWert
            Next
            ' This restores the stored flags onto the entries and is the counterpart of the loop
            ' in Speichern.
            If emod.JahresModell.Vorjahr1 Then VorjahrVWschreiben(Jahr - 1, emod.VorJahresListe)
            If emod.JahresModell.Vorjahr2 Then VorjahrVWschreiben(Jahr - 2, emod.VorJahresListe)
            If emod.JahresModell.Vorjahr3 Then VorjahrVWschreiben(Jahr - 3, emod.VorJahresListe)
            If emod.JahresModell.Vorjahr4 Then VorjahrVWschreiben(Jahr - 4, emod.VorJahresListe)
            If emod.JahresModell.Vorjahr5 Then VorjahrVWschreiben(Jahr - 5, emod.VorJahresListe)

            ErtragsListe.Add(emod)
        Else
            ' The crop is already listed, so only its totals grow.
            emod.Flaeche += Fläche
            emod.Anzahl += Anzahl


        End If
    End Sub
    ''' <summary>
    ''' This only ever sets True, and it leaves entries of other years untouched.
    ''' </summary>
    Private Sub VorjahrVWschreiben(Jahr As Integer, Liste As List(Of vmJahresWert))
        For Each JW In Liste
            If JW.KulturErtrag.Jahr = Jahr Then JW.VerwendeVorjahr = True
        Next

    End Sub
    ''' <summary>
    ''' The search stops at the first entry with the matching year.
    ''' </summary>
    Private Function VorJahrVWlesen(Jahr As Integer, Liste As List(Of vmJahresWert)) As Boolean

        For Each JW In Liste
            If JW.KulturErtrag.Jahr = Jahr Then Return JW.VerwendeVorjahr
        Next
        Return True

    End Function
End Class
