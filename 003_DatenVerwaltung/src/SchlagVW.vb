' Lets a user edit an existing field plot or create a new one in a modal dialog, and keeps a
' filtered view of plots for the current farm and harvest year. Setting AktuellesJahr or
' AktuellerBetrieb copies the value into the shared SLGFilter and reapplies it to SchlagView.
' OnSchlagEdit builds a fresh VMSchlag with filtered, name-sorted views over the shared data lists
' and fills it from Schlag.Clone or from defaults. After the dialog is confirmed, it writes parcel
' assignments and biodiversity data back and returns the edited object through EditetSchlag. The
' caller must read EditetSchlag right after a True result, because the next call replaces it.
Imports System.CodeDom
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.ObstBiodiversitaet
Imports Datenmodel.GrundDaten.Schlaege
Imports Datenmodel.GrundDaten.SchlagFlurstueckeZuOrdnungen
Imports DatenVerwaltung.Anbauplan


Public Class SchlagVW
    ''' <summary>
    ''' Every list view below is built over collections reached through this one shared instance.
    ''' </summary>
    Dim DModell As Daten = Daten.Instance
    Public ParentWindow As Window

    Public Property _AktJahr As Integer
    Public Property AktuellesJahr As Integer
        Get
            Return _AktJahr
        End Get
        Set(value As Integer)
            _AktJahr = value
            ' The filter object is updated before refiltering, so the view never runs with the old
            ' year.
            SLGFilter.Jahr = _AktJahr
            SchlägeFiltern()

        End Set
    End Property
    Private _AktBetrieb As Betriebe.Betrieb
    Public Property AktuellerBetrieb As Betriebe.Betrieb
        Get
            Return _AktBetrieb
        End Get
        Set(value As Betriebe.Betrieb)
            _AktBetrieb = value
            SLGFilter.Betrieb = _AktBetrieb
            SchlägeFiltern()
        End Set
    End Property
    Public Property DirektEdit As Boolean
    Private SLGFilter As New SchlagFilter
    ''' <summary>
    ''' Filter predicate for plot views: the harvest year and farm must match, but a referenced plot
    ''' or a plot with year 0 can override a mismatch.
    ''' </summary>
    Public Class SchlagFilter
        Public Property Jahr As Integer
        Public Property Betrieb As Betriebe.Betrieb
        Public Property ShowLeerSchlag As Boolean
        Public Property ReferenzSchlag As Nullable(Of Guid)
        Public Function Filter(item As Object) As Boolean
            ' With no farm set, every item is rejected, so the view stays empty until
            ' AktuellerBetrieb is assigned.
            If Me.Betrieb Is Nothing Then
                Return False
            Else
                Dim sch As Schlag = TryCast(item, Schlag)
                Dim res As Boolean = True
                ' Items that are not Schlag keep res = True and pass the filter.
                If sch IsNot Nothing Then
                    If sch.Erntejahr <> Jahr Then res = False
                    ' The farm is compared by reference, so an equal but different Betrieb
                    ' instance does not match.
                    If sch.Betrieb IsNot Me.Betrieb Then res = False
                    If Me.ReferenzSchlag IsNot Nothing AndAlso sch.Id = ReferenzSchlag Then
                        res = True
                    End If
                    If Me.ShowLeerSchlag AndAlso sch.Erntejahr = 0 Then
                        res = True
                    End If
                End If
                Return res

            End If

        End Function
    End Class
    Public Property SchlagView As ListCollectionView
    Private Sub SchlägeFiltern()
        ' The view is created lazily on the first filter change, and the same view is reused
        ' afterwards.
        If SchlagView Is Nothing Then SchlagView = New ListCollectionView(DModell.Grunddaten.Schlaege.SchlagListe.DataCollection)
        ' Assigning Filter makes the ListCollectionView re-evaluate every item, even when the same
        ' delegate is assigned again.
        SchlagView.Filter = AddressOf SLGFilter.Filter
    End Sub

    Public AnbauVerwaltung As AnbauVW
    Public Property ZeigeSkizzen As Boolean

    Public Class DataElementFilter
        Public IstKultur As Boolean
        Public SearchObjekt As Object
        Public RefKultur As New List(Of Object)
        Public Function Filter(item As Object) As Boolean
            Dim ms As DatenElemetMaster = TryCast(item, DatenElemetMaster)
            ' In culture mode, an element is shown when it is the SearchObjekt, when Anzeigen is
            ' set, or when it is one of the current plot's cultures held in RefKultur. Nothing
            ' items are always rejected.
            If Me.IstKultur Then
                If SearchObjekt IsNot Nothing Then
                    If ms Is SearchObjekt Then Return True
                End If
                If ms IsNot Nothing AndAlso (ms.Anzeigen OrElse RefKultur.Contains(ms)) Then Return True Else Return False
            Else
                If ms IsNot Nothing AndAlso (ms.Anzeigen OrElse Me.RefKultur Is ms) AndAlso ms.Id.ToString <> "00000000-0000-0000-0000-000000000000" Then
                    Return True
                Else
                    Return False
                End If

            End If

        End Function
    End Class

    Private WithEvents KulturListe As Kulturen = DModell.Grunddaten.Kulturen
    ''' <summary>
    ''' A single filter instance is shared by all culture views and by the district view, so its
    ''' fields must be set before any view is refreshed.
    ''' </summary>
    Private KulturFilter As New DataElementFilter
    Private Sub KulturenFiltern()
        ' Reassigning the filter on each view forces it to refresh against the current
        ' KulturFilter state.
        xSchlag.HauptfruchtListe.Filter = AddressOf KulturFilter.Filter
        xSchlag.VorfruchtListe.Filter = AddressOf KulturFilter.Filter
        xSchlag.VorVorfruchtListe.Filter = AddressOf KulturFilter.Filter
    End Sub
    Private Sub KulturListe_PropertyChanged(id As Guid) Handles KulturListe.MapObjectChanged
        ' Refiltering is needed only after an edit session has created xSchlag, because before
        ' that the views do not exist.
        If xSchlag IsNot Nothing Then KulturenFiltern()
    End Sub
    Private xSchlag As VMSchlag
    Public EditetSchlag As Schlag
    Public Function OnSchlagEdit(Schlag As Schlag, Optional ParaList As List(Of Object) = Nothing, Optional Betrieb As Betriebe.Betrieb = Nothing) As Boolean
        ' Each edit starts from a new view model, so nothing from an earlier dialog carries over.
        xSchlag = New VMSchlag With {.AnbauVerwaltung = Me.AnbauVerwaltung, .DirektEdit = DirektEdit}
        xSchlag.GemarkungsListe = New ListCollectionView(DModell.Grunddaten.Gemarkungen.GemarkungsListe.DataCollection)
        xSchlag.GemarkungsListe.Filter = AddressOf KulturFilter.Filter
        xSchlag.GemarkungsListe.SortDescriptions.Add(New SortDescription("Name", ComponentModel.ListSortDirection.Ascending))
        ' RefKultur keeps the edited plot's main, previous and second-previous cultures selectable
        ' even when their Anzeigen flag is off. For a new plot the list stays empty.
        KulturFilter.IstKultur = True
        KulturFilter.RefKultur.Clear()
        If Schlag IsNot Nothing Then
            KulturFilter.RefKultur.Add(Schlag.Hauptkultur)
            KulturFilter.RefKultur.Add(Schlag.Vorkultur)
            KulturFilter.RefKultur.Add(Schlag.VorVorkultur)
        End If
        xSchlag.HauptfruchtListe = New ListCollectionView(DModell.Grunddaten.Kulturen.KulturListe.DataCollection)
        xSchlag.HauptfruchtListe.Filter = AddressOf KulturFilter.Filter
        If Schlag IsNot Nothing Then
            If Not xSchlag.HauptfruchtListe.Contains(Schlag.Hauptkultur) Then
                KulturFilter.SearchObjekt = Schlag.Hauptkultur
                KulturFilter.SearchObjekt = Nothing
            End If
        End If
        xSchlag.HauptfruchtListe.SortDescriptions.Add(New SortDescription("Name", ComponentModel.ListSortDirection.Ascending))
        xSchlag.VorfruchtListe = New ListCollectionView(DModell.Grunddaten.Kulturen.KulturListe.DataCollection)

        xSchlag.VorfruchtListe.SortDescriptions.Add(New SortDescription("Name", ComponentModel.ListSortDirection.Ascending))
        xSchlag.VorVorfruchtListe = New ListCollectionView(DModell.Grunddaten.Kulturen.KulturListe.DataCollection)
        xSchlag.VorVorfruchtListe.SortDescriptions.Add(New SortDescription("Name", ComponentModel.ListSortDirection.Ascending))

        xSchlag.SortenView = New ListCollectionView(DModell.Betriebsmittel.Saatgut.SortenListe.DataCollection)
        xSchlag.SortenView.SortDescriptions.Add(New SortDescription("Name", ComponentModel.ListSortDirection.Ascending))



        KulturenFiltern()
        ' Grouping by SchlagNr gives each visible number of this farm and year once, in ascending
        ' order, for the dialog to check against.
        For Each Gruppe In From S As Schlag In DModell.Grunddaten.Schlaege.SchlagListe.DataCollection Where S.Anzeigen AndAlso S.Betrieb Is AktuellerBetrieb And S.Erntejahr = AktuellesJahr And S.NutzNummer = 0 Order By S.SchlagNr Group By SNr = S.SchlagNr Into Nummern = Group
            xSchlag.VorhandeneNummern.Add(Gruppe.SNr)
        Next
        ' Max throws on an empty sequence, so MaxNummer is set only when at least one primary plot
        ' (NutzNummer 0) exists. This query, unlike the one above, also counts plots with Anzeigen
        ' off.
        If (From S As Schlag In DModell.Grunddaten.Schlaege.SchlagListe.DataCollection Where S.Betrieb Is AktuellerBetrieb And S.Erntejahr = AktuellesJahr And S.NutzNummer = 0).Count > 0 Then
            xSchlag.MaxNummer = (From S As Schlag In DModell.Grunddaten.Schlaege.SchlagListe.DataCollection Where S.Betrieb Is AktuellerBetrieb And S.Erntejahr = AktuellesJahr And S.NutzNummer = 0).Max(Function(S) S.SchlagNr)

        End If


        If Schlag IsNot Nothing Then
            ' The dialog edits the object returned by Clone, and on confirm that object, not the
            ' passed Schlag, is handed back.
            xSchlag.Daten = Schlag.Clone
            If xSchlag.Daten.BioDiversitaet Is Nothing Then
                xSchlag.BioDivData = New BiodivData(DModell.Grunddaten.ObstBiodivers)
            Else
                xSchlag.BioDivData = xSchlag.Daten.BioDiversitaet.Clone
            End If
        Else
            xSchlag.IstNeuanlage = True
            ' The farm comes from the Betrieb argument when one is given, otherwise from the data
            ' model's current farm.
            xSchlag.Daten = New Schlag(DModell.Grunddaten.Schlaege) With {.Erntejahr = AktuellesJahr, .Aktiv = True, .Anzeigen = True, .Betrieb = If(Betrieb Is Nothing, DModell.AktuellerBetrieb, Betrieb)}
            ' ParaList supplies name, area and, optionally, plot number at indexes 0, 1 and 2, and
            ' each value is converted on assignment.
            If ParaList IsNot Nothing Then
                xSchlag.Daten.Name = ParaList(0)
                xSchlag.Daten.Flaeche = ParaList(1)
                If ParaList.Count > 2 Then
                    xSchlag.Daten.SchlagNr = ParaList(2)
                End If
            End If

            ' The three culture slots are all set to the element that the Kulturen list returns
            ' for this fixed Guid.
            xSchlag.Daten.Hauptkultur = Daten.Instance.Grunddaten.Kulturen.GetElement(Guid.Parse("00000000-0000-0000-0000-000000000000"))
            xSchlag.Daten.Vorkultur = Daten.Instance.Grunddaten.Kulturen.GetElement(Guid.Parse("00000000-0000-0000-0000-000000000000"))
            xSchlag.Daten.VorVorkultur = Daten.Instance.Grunddaten.Kulturen.GetElement(Guid.Parse("00000000-0000-0000-0000-000000000000"))
            xSchlag.Daten.Durchwurzelungstiefe = DModell.AktuelleSettings.Durchwurzelungstiefe
            xSchlag.Daten.Humusgehalt = DModell.AktuelleSettings.HumusAckerland
            xSchlag.Daten.Bodenwertzahl = 45
            xSchlag.BioDivData = New BiodivData(DModell.Grunddaten.ObstBiodivers)
            xSchlag.Daten.Wasserfuehrung = DModell.Stammdaten.Wasserfuehrung.GetElement(0)
            xSchlag.Daten.Hangneigung = DModell.Stammdaten.Hangneigung.GetElement(0)
            xSchlag.Daten.Bodenart = DModell.Stammdaten.Bodenart.GetElement("sL")
            xSchlag.Daten.AnzeigeOptionen = DModell.Grunddaten.SchlagAnzeigeOptionen
        End If
        If xSchlag.Daten.FlurstueckZuordnungen IsNot Nothing Then
            For Each fs As SchlagFlurstueckZuordnung In xSchlag.Daten.FlurstueckZuordnungen
                ' Each parcel assignment is wrapped with its own clone, so the dialog works on the
                ' wrappers and not on the plot's collection.
                xSchlag.Flurstücke.Add(New VMSchlag.VMSchlagFlurstück With {.FSZu = fs.Clone})
            Next
        End If

        ' The list of predecessor plots always shows year-0 plots and the plot named by Vornummer.
        ' For a primary plot (NutzNummer 0) it lists the previous harvest year: for example,
        ' Erntejahr N filters on N − 1. Other plots filter on the same year.
        Dim SF As New SchlagFilter With {.ShowLeerSchlag = True, .ReferenzSchlag = xSchlag.Daten.Vornummer}
        SF.Betrieb = AktuellerBetrieb
        If xSchlag.Daten.NutzNummer = 0 Then
            SF.Jahr = xSchlag.Daten.Erntejahr - 1
        Else
            SF.Jahr = xSchlag.Daten.Erntejahr
        End If
        xSchlag.VorSchlagListe = New ListCollectionView(DModell.Grunddaten.Schlaege.SchlagListe.DataCollection)
        xSchlag.VorSchlagListe.Filter = AddressOf SF.Filter
        xSchlag.VorSchlagListe.SortDescriptions.Add(New SortDescription("SchlagNr", ComponentModel.ListSortDirection.Ascending))
        xSchlag.Hauptfrucht = xSchlag.Hauptfrucht
        Dim win As New fwpSchlagEdit
        ' The explicit parent window is used only in direct-edit mode; otherwise the dialog is
        ' owned by the main window.
        If Me.DirektEdit AndAlso ParentWindow IsNot Nothing Then
            win.Owner = ParentWindow
        Else
            win.Owner = DModell.MainWindow
        End If
        win.DataContext = xSchlag
        xSchlag.Window = win
        win.ShowInTaskbar = True
        ' ShowDialog returns a nullable Boolean, and a Nothing result is treated like cancel.
        If win.ShowDialog Then
            If xSchlag.Daten.FlurstueckZuordnungen IsNot Nothing Then
                ' The assignment list is cleared and rebuilt from the dialog's wrappers, so
                ' removals and additions made in the dialog take effect. If the list was Nothing
                ' and no parcels remain, it stays Nothing.
                xSchlag.Daten.FlurstueckZuordnungen.Clear()
            End If

            ' Biodiversity data is kept only for permanent cultures whose category key is "O" and
            ' only when it holds values. In every other case it is removed.
            If xSchlag.Daten.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "O" AndAlso xSchlag.Daten.Hauptkultur.Dauerkultur Then
                If xSchlag.BioDivData.HatWerte() Then
                    xSchlag.Daten.BioDiversitaet = xSchlag.BioDivData
                Else
                    xSchlag.Daten.BioDiversitaet = Nothing
                End If
            Else
                xSchlag.Daten.BioDiversitaet = Nothing
            End If
            If xSchlag.Flurstücke.Count > 0 Then
                If Me.xSchlag.Daten.FlurstueckZuordnungen Is Nothing Then xSchlag.Daten.FlurstueckZuordnungen = New ObjectModel.ObservableCollection(Of SchlagFlurstueckZuordnung)
                For Each fs In xSchlag.Flurstücke
                    xSchlag.Daten.FlurstueckZuordnungen.Add(fs.FSZu)
                Next
            End If

            EditetSchlag = xSchlag.Daten


            Return True
        Else
            ' On cancel, EditetSchlag is reset so that no stale result from an earlier edit
            ' remains.
            EditetSchlag = Nothing
            Return False
        End If

    End Function
End Class
