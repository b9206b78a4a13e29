' Shows the current farm's fields for one harvest year on a map, coloured by a chosen soil-test
' mode. GetControl fills the year range and mode captions, creates the view bound to this object,
' puts the map into its panel and only then sets AktuellesJahr. Setting the year, the WSG filter
' or the mode each rebuilds the filtered field list and hands it to the map. This order matters
' because that rebuild calls into SchlagMAP. When the map reports a field via EnterSchlag,
' AktuellerSchlag is updated and announced to bindings.
Imports MapViewer
Imports Datenmodel
Imports Datenmodel.GrundDaten
Imports System.Windows.Controls

Namespace Boden
Public Class VmProbenViewer
    Inherits DatenViewMaster

    Public Overrides Function GetControl() As UserControl
        Einrichten()
        Dim C As New ucBUviewer
        C.DataContext = Me
        OnAddSchlagMAP(C.panContent)
        ' Set after OnAddSchlagMAP because the setter calls SchlagListeFuellen, which uses
        ' SchlagMAP; before that call SchlagMAP is still Nothing.
        AktuellesJahr = DModell.AktuellesJahr

        Return C
    End Function

   
    Private Sub Einrichten()
        ' If the current farm has no fields, only the current year is listed.
        Dim MinJahr As Integer = DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(S) S.Betrieb Is DModell.AktuellerBetrieb).Select(Function(S) S.Erntejahr).DefaultIfEmpty(DModell.AktuellesJahr).Min()
        Dim MaxJahr As Integer = DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(S) S.Betrieb Is DModell.AktuellerBetrieb).Select(Function(S) S.Erntejahr).DefaultIfEmpty(DModell.AktuellesJahr).Max()
        ' The range is inclusive and has no gaps, so fields only in the first and fourth year of a
        ' span still list all four years.
        For Jahr As Integer = MinJahr To MaxJahr
            JahresListe.Add(Jahr)
        Next
        ' Keys are BUModi values, matching the Integer type of AktuellerModus so a selected key
        ' can be assigned to it directly.
        ModusListe(BUModi.Pwerte) = "P-Versorgung"
        ModusListe(BUModi.Kwerte) = "K-Versorgung"
        ModusListe(BUModi.MGwerte) = "Mg-Versorgung"
        ModusListe(BUModi.Nmin) = "Nmin-Werte"
    End Sub

    Property ModusListe As New Dictionary(Of Integer, String)

    Property JahresListe As New List(Of Integer)

    Private _AktuellesJahr As Integer
    Property AktuellesJahr As Integer
        Get
            Return _AktuellesJahr
        End Get
        Set(value As Integer)
            _AktuellesJahr = value
            SchlagListeFuellen()
        End Set
    End Property

    Private _NurWSGSchlaege As Boolean
    Property NurWSGSchlaege As Boolean
        Get
            Return _NurWSGSchlaege
        End Get
        Set(value As Boolean)
            _NurWSGSchlaege = value
            SchlagListeFuellen()
        End Set
    End Property
    ''' <summary>
    ''' Keeps only fields of the current farm marked for display, in AktuellesJahr, with NutzNummer
    ''' 0, a main-crop category key other than "X" and existing geodata; with NurWSGSchlaege set,
    ''' only IstWSG fields remain.
    ''' </summary>
    Private Sub SchlagListeFuellen()
        Dim SchlaegeList = DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(S) S.Betrieb Is DModell.AktuellerBetrieb AndAlso
                                                                                     S.Anzeigen AndAlso (Not NurWSGSchlaege OrElse S.IstWSG) AndAlso
                                                                                     S.Erntejahr = AktuellesJahr AndAlso
                                                                                     S.NutzNummer = 0 AndAlso S.Hauptkultur.Kulturgruppe.KulturKategorie.Key <> "X" AndAlso
                                                                                     Not S.GeoDaten Is Nothing)


        SchlagMAP.SchlaegeBoden(SchlaegeList.ToList, AktuellerModus)
    End Sub

    ''' <summary>
    ''' Stored as BUModi but exposed as Integer, so values convert on each get and set; the map
    ''' starts in P mode.
    ''' </summary>
    Private _AktuellerModus As BUModi = BUModi.Pwerte
    Property AktuellerModus As Integer
        Get
            Return _AktuellerModus
        End Get
        Set(value As Integer)
            _AktuellerModus = value
            SchlagListeFuellen()
        End Set
    End Property

    Private WithEvents SchlagMAP As ucMapForm
    ''' <summary>
    ''' Raised by the map when the user enters a field; it forwards the field to the bound detail
    ''' area.
    ''' </summary>
    Private Sub SchlagMAP_EnterSchlag(Schlag As Schlaege.Schlag) Handles SchlagMAP.EnterSchlag
        AktuellerSchlag = Schlag


    End Sub
    ''' <summary>
    ''' Only the first call creates and inserts the map; later calls leave every panel, including a
    ''' different one passed in, untouched.
    ''' </summary>
    Public Sub OnAddSchlagMAP(Panel As Panel)
        If SchlagMAP Is Nothing Then
            SchlagMAP = New ucMapForm
            SchlagMAP.SetZoom(14)
            SchlagMAP.ZeigeSchlagWahl(False)
            Panel.Children.Clear()
            Panel.Children.Add(SchlagMAP)
            SchlagMAP.AddAlleSchläge(AktuellesJahr)
        End If
    End Sub

#Region "Datenfelder für Tabelle"

    ''' <summary>
    ''' Each colour property fetches the class element by its letter from the PKlasse master data
    ''' and returns its background, untyped as Object.
    ''' </summary>
    Public ReadOnly Property AFarbe
        Get
            Dim pf As Datenmodel.Stammdaten.BodenProbeFarben.BodenProbeFrabe = DModell.Stammdaten.PKlasse.GetElement("A")
            Return pf.Hintergrund
        End Get
    End Property
    Public ReadOnly Property BFarbe
        Get
            Dim pf As Datenmodel.Stammdaten.BodenProbeFarben.BodenProbeFrabe = DModell.Stammdaten.PKlasse.GetElement("B")
            Return pf.Hintergrund
        End Get
    End Property
    Public ReadOnly Property CFarbe
        Get
            Dim pf As Datenmodel.Stammdaten.BodenProbeFarben.BodenProbeFrabe = DModell.Stammdaten.PKlasse.GetElement("C")
            Return pf.Hintergrund
        End Get
    End Property
    Public ReadOnly Property DFarbe
        Get
            Dim pf As Datenmodel.Stammdaten.BodenProbeFarben.BodenProbeFrabe = DModell.Stammdaten.PKlasse.GetElement("D")
            Return pf.Hintergrund
        End Get
    End Property
    Public ReadOnly Property EFarbe
        Get
            Dim pf As Datenmodel.Stammdaten.BodenProbeFarben.BodenProbeFrabe = DModell.Stammdaten.PKlasse.GetElement("E")
            Return pf.Hintergrund
        End Get
    End Property

    Private _AktuellerSchlag As Schlaege.Schlag
    ''' <summary>
    ''' The setter raises PropertyChanged so views bound to the selected field refresh.
    ''' </summary>
    Public Property AktuellerSchlag As Schlaege.Schlag
        Get
            Return _AktuellerSchlag
        End Get
        Set(value As Schlaege.Schlag)
            _AktuellerSchlag = value
            OnPropertyChanged("AktuellerSchlag")
        End Set
    End Property
#End Region

End Class
End Namespace
