' Builds the view-models behind export dialogs. vmPachtvertrag lets the user pick a lessor and
' tick that lessor's leased parcels, and VmZeitraum collects a date range. BetriebsmittelContainer
' gathers one operating resource's stock figures and movements. The vmPachtvertrag constructor
' wraps displayed lessor parcels in PachtWahl items behind a filtered ListCollectionView. Choosing
' a lessor swaps the filter, and each tick raises Wahlwechsel, which recounts visible ticks and
' re-announces DatenOK.
Imports System.ComponentModel
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Media
Imports Datenmodel
Imports Datenmodel.GrundDaten.Eigentuemer
Imports Datenmodel.GrundDaten.Flurstuecke
Imports Datenmodel.GrundDaten.Schlaege
Namespace ExportExcel
Public Class vmPachtvertrag
    Inherits DatenViewMaster
    Public Event Print(value As vmPachtvertrag)
    ''' <summary>
    ''' Filter predicate for FSView. Items that are not PachtWahl are hidden, and a parcel shows
    ''' only when its owner is the very same Eigner object as Eigentümer.
    ''' </summary>
    Private Class FlurstückFilter
        Public Eigentümer As Eigner
        Public Function Filter(item As Object) As Boolean
            Dim lc = TryCast(item, PachtWahl)
            If lc Is Nothing Then Return False
            ' The comparison uses Is, so it matches by reference, not by equal content. The blank
            ' placeholder lessor from the constructor therefore matches no parcel that holds a
            ' different object.
            Return If(lc.Flurstück.Eigentuemer Is Eigentümer, True, False)
        End Function
    End Class
    ''' <summary>
    ''' A single shared instance. Changing its Eigentümer does not refresh FSView by itself;
    ''' FiltereFS must be called afterwards.
    ''' </summary>
    Private FSFilter As FlurstückFilter = New FlurstückFilter
    Class PachtWahl
        Public Event Wahlwechsel()
        Private _Flurstück As Flurstueck
        ''' <summary>
        ''' Referenz auf das FLurstück
        ''' </summary>
        ''' <returns></returns>
        Public Property Flurstück As Flurstueck
            Get
                Return _Flurstück
            End Get
            Set(ByVal value As Flurstueck)
                _Flurstück = value
                ' Without an end date, PachtEnde becomes the text "unbefristet" and StatusFarbe
                ' keeps its default value.
                If Flurstück.PachtEnde.HasValue Then
                    Me.PachtEnde = Flurstück.PachtEnde.Value.Date
                    ' DateDiff by month counts calendar-month boundaries. An end 2 months ahead
                    ' gives Red, 5 gives OrangeRed, 18 gives Yellow and 30 gives LightGreen. An
                    ' end already past gives a negative number and therefore Red.
                    Dim Differenz = DateDiff(DateInterval.Month, Now.Date, Flurstück.PachtEnde.Value)
                    If Differenz < 3 Then
                        StatusFarbe = Colors.Red
                    ElseIf Differenz < 12 Then
                        StatusFarbe = Colors.OrangeRed
                    ElseIf Differenz < 24 Then
                        StatusFarbe = Colors.Yellow
                    Else
                        StatusFarbe = Colors.LightGreen
                    End If
                Else
                    PachtEnde = "unbefristet"
                End If
            End Set
        End Property
        Private _Gewählt As Boolean
        ''' <summary>
        ''' Pachtvetrag wird als gewählt
        ''' </summary>
        ''' <returns></returns>
        Public Property Gewählt As Boolean
            Get
                Return _Gewählt
            End Get
            Set(ByVal value As Boolean)
                _Gewählt = value
                ' Raised on every assignment, even when the value is unchanged, so the owner
                ' recounts each time.
                RaiseEvent Wahlwechsel()
            End Set
        End Property
        ''' <summary>
        ''' Ende des Pachtvertrags
        ''' </summary>
        ''' <returns></returns>
        Public Property PachtEnde As String
        ''' <summary>
        ''' Statusfarbe evt. kürzer als drei Monate bis Ende, kürzer als 12 Monate
        ''' </summary>
        ''' <returns></returns>
        Public Property StatusFarbe As Color
    End Class
    Private _AktuellerVerpächter As Eigner
    ''' <summary>
    ''' Aktuell gewählter Verpächter
    ''' </summary>
    ''' <returns></returns>
    Public Property AktuellerVerpächter As Eigner
        Get
            Return _AktuellerVerpächter
        End Get
        Set(ByVal value As Eigner)
            ' The order matters: the filter must be replaced before Auswerten runs, because
            ' Auswerten counts only parcels visible in FSView. Ticks on the previous lessor's
            ' parcels then stop counting toward DatenOK.
            _AktuellerVerpächter = value
            FSFilter.Eigentümer = _AktuellerVerpächter
            FiltereFS()
            Auswerten()
        End Set
    End Property
    ''' <summary>
    ''' Bedingter Filter wirket auf FSView 
    ''' </summary>
    Private Sub FiltereFS()
        ' Assigning Filter makes the view re-evaluate every item, which applies the new
        ' Eigentümer. Changing FSFilter.Eigentümer alone would leave the old rows shown.
        FSView.Filter = AddressOf FSFilter.Filter
    End Sub
    Private _Gelesen As Boolean
    ''' <summary>
    ''' Pacht erfolgreich gelesen
    ''' </summary>
    ''' <returns></returns>
    Public Property Gelesen As Boolean
        Get
            Return _Gelesen
        End Get
        Set(ByVal value As Boolean)
            _Gelesen = value
            ' DatenOK depends on Gelesen, so bound controls are told to re-read it.
            OnPropertyChanged("DatenOK")
        End Set
    End Property
    Public Function ShowPachtvertrag() As Boolean
        Dim fwp = New fwpPachtvertrag() With {.DataContext = Me}

        Return fwp.ShowDialog
    End Function
    Public Overrides Function GetControl() As UserControl
        Return New ucPachtvertrag With {.DataContext = Me}
    End Function
    ''' <summary>
    ''' gefilterte Ansicht
    ''' </summary>
    ''' <returns></returns>
    Public Property FSView As ListCollectionView
    ''' <summary>
    ''' Liste der Verpächter
    ''' </summary>
    ''' <returns></returns>
    Public Property VerpächterListe As New List(Of Eigner)
    Public Sub New()
        ' Groups the displayed parcels by owner, giving one entry per distinct owner, including a
        ' Nothing owner if any parcel has one.
        Dim VerpächterQuery = From F In DModell.Grunddaten.Flurstuecke.FlurstuecksListe.Values
                              Where F.Anzeigen
                              Group By F.Eigentuemer Into Group
        ' A blank first entry that starts as the selection. Since the filter compares by
        ' reference, no parcel is listed until a real lessor is chosen.
        _AktuellerVerpächter = New Eigner(Nothing) With {.Kontakt = New GrundDaten.Kontakte.Kontakt(Nothing)}
        VerpächterListe.Add(_AktuellerVerpächter)

        For Each v In VerpächterQuery
            ' Owners are left out if they are missing or not displayed, if they are not of the
            ' Verpächter form, or if their contact Id contains the fixed text below.
            If v?.Eigentuemer IsNot Nothing Then
                If v.Eigentuemer.Anzeigen Then
                    If v.Eigentuemer.EigentumTyp = GrundDaten.Eigentuemer.Eigner.EigentumsFormen.Verpächter _
                        Then
                        If Not v.Eigentuemer.Kontakt.Id.ToString.Contains("0052-000000000102") Then
                            VerpächterListe.Add(v.Eigentuemer)

                        End If

                    End If
                End If
            End If
        Next
        ' Only displayed parcels of the lessor-parcel type become choices. Each gets the
        ' Wahlwechsel handler, so ticking it recounts and updates DatenOK.
        For Each fs In DModell.Grunddaten.Flurstuecke.FlurstuecksListe.Values
            If fs.Anzeigen Then
                If fs.EigentumTyp = GrundDaten.Flurstuecke.Flurstueck.EigentumsTypen.Verpächterflurstück Then
                    Dim p = New PachtWahl With {.Flurstück = fs}
                    AddHandler p.Wahlwechsel, AddressOf Auswerten
                    FSListe.Add(p)
                End If
            End If
        Next
        FSView = New ListCollectionView(FSListe)
        FSFilter.Eigentümer = _AktuellerVerpächter
        FiltereFS()
        ' Lessors and parcels are read, so a chosen parcel can enable OK.
        Gelesen = True
    End Sub
    Private Sub Auswerten()
        Dim Anz As Integer = 0
        ' Enumerating the view yields only items that pass the current filter.
        For Each w As PachtWahl In FSView
            If w.Gewählt Then
                Anz += 1
            End If
        Next
        ' For example, two ticked visible parcels give Anz = 2 and bAnzahl True; zero ticks gives
        ' False and disables DatenOK.
        bAnzahl = Anz > 0
        OnPropertyChanged("Hinweis")
        OnPropertyChanged("DatenOK")
    End Sub
    Public Sub OnPrint()
        RaiseEvent Print(Me)
    End Sub
    ''' <summary>
    ''' Liste der angezeigten Verpächterflurstücke zur Auswahl
    ''' </summary>
    ''' <returns></returns>
    Public Property FSListe As New List(Of PachtWahl)
    ''' <summary>
    ''' Hinweis zur Anzeige f. Wahlanzahl
    ''' </summary>
    Public Property Hinweis As String
    Private bAnzahl As Boolean
    Public ReadOnly Property DatenOK As Boolean
        Get
            ' True only when data was read and at least one visible parcel is ticked.
            Return bAnzahl And Gelesen
        End Get
    End Property
End Class
Public Class VmZeitraum
    Inherits ViewModelMaster
    Implements IDataErrorInfo
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Beginn d. ZeitTraumes
    ''' </summary>
    ''' <returns></returns>
    Public Property Von As Date?
    ''' <summary>
    ''' Ende d. ZeitTraumes
    ''' </summary>
    ''' <returns></returns>
    Public Property Bis As Date?
    Private bVon As Boolean
    Private bBis As Boolean
    ''' <summary>
    ''' The binding engine calls this for each validated property, and the call also records whether
    ''' that date passed. The returned text is Cu after the check. bVon and bBis stay False until
    ''' each column has been queried, so DatenOK starts out False.
    ''' </summary>
    Public Shadows ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
        Get
            Dim Cu = ""
            Select Case columnName
                Case "Von"
                    bVon = Prüfen.WertCheck(Von, Cu, 0, False, False)
                Case "Bis"
                    bBis = Prüfen.WertCheck(Bis, Cu, 0, False, False)
            End Select
            ' Validity of either date feeds DatenOK, so bindings are told to re-read it after
            ' every check.
            OnPropertyChanged("DatenOK")
            Return Cu
        End Get
    End Property
    ''' <summary>
    ''' Zeigt das Fenster zur Zeitraumwahl
    ''' </summary>
    Public Function ShowZeitraumwahl() As Boolean
        Dim fwp = New fwpZeitraum() With {.DataContext = Me}

        Return fwp.ShowDialog()
    End Function
    Public ReadOnly Property DatenOK As Boolean
        Get
            Return bVon And bBis
        End Get
    End Property

    ''' <summary>
    ''' Always empty; errors are reported only per field through Item.
    ''' </summary>
    Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
        Get
            Return ""
        End Get
    End Property
End Class
''' <summary>
''' diese Klasse fasst Bewegngen drei verschiedener Arten zusammen, für Auswertungen z.B. Hoftorbilanz
''' </summary>
Public Class BetriebsmittelContainer
    ''' <summary>
    ''' BewegungsMöglichkeiten
    ''' </summary>
    Public Enum BewegnungsTypen
        Ausbringung
        Zugang
        Abgabe
    End Enum
    ''' <summary>
    ''' One movement of the resource. BewegungsTyp tells whether it is a field application, an
    ''' incoming delivery or an outgoing transfer, and Schlag, Satz and Partner carry its related
    ''' data.
    ''' </summary>
    Public Class BewegungsDetail
        Public Property Datum As Date
        Public Property Partner As GrundDaten.Betriebe.Betrieb
        Public Property Schlag As Schlag
        Public Property Satz As GrundDaten.Saetze.Satz
        Public Property Menge As Double
        Public Property BewegungsTyp As BewegnungsTypen
    End Class
    ''' <summary>
    ''' das Betriebsmittel
    ''' </summary>
    Public Property BMittel As Datenmodel.Betriebsmittel.BetriebsmittelElementMaster
    ''' <summary>
    ''' Bestand am 1. Jan
    ''' </summary>
    Public Property Anfangsbestand As Double?
    ''' <summary>
    ''' Bestand am 31. Dez - iN Anfangsbestand + Zugang - Abgäbe
    ''' </summary>
    Public Property Endbestand As Double?
    ''' <summary>
    ''' Betriebsmittel auf Feld gebracht
    ''' </summary>
    Public Property Ausbringung As Double?
    ''' <summary>
    ''' Starts empty, and movements of all three types go into this one list.
    ''' </summary>
    Public Property BewegungsListe As New List(Of BewegungsDetail)
End Class
End Namespace
