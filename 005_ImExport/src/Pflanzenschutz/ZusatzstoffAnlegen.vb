' View model for a dialog that adds items of three categories to the local Pflanzenschutzmittel
' list. The constructor fills the category choices and loads the server name lists through Laden.
' ShowZusatzStoffe selects the additive category and opens fwpZusatzStoffe with this object as
' DataContext. Setting AktuelleKategorie picks the list and whether entry is manual (Hand), and
' setting MittelName looks up a matching server item and sets EinpflegenEnable. OnEinpflegen then
' builds a manual item under HandID, or copies the matching server row, saves it and clears the
' input.
Imports Datenmodel
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stammdaten.Einheiten
Imports Datenmodel.Datenbank

Namespace Pflanzenschutz
Public Class ZusatzstoffAnlegen
    Inherits ViewModelMaster

    ''' <summary>
    ''' Dictionary keys are the MittelArt values, and the strings are the display names of the
    ''' category choices.
    ''' </summary>
    Public Sub New()
        MittelKategorien.Add(MittelArt.PsMittelZusatz, "Zusatzstoffe")
        MittelKategorien.Add(MittelArt.Staerkungsmittel, "Pflanzenstärkung")
        MittelKategorien.Add(MittelArt.Pflanzenhilfsmittel, "Pflanzenhilfsmittel")
        Laden()
    End Sub

    ''' <summary>
    ''' Opens the dialog modally. Clearing MittelName leaves EinpflegenEnable False, so nothing can
    ''' be added until a name is entered.
    ''' </summary>
    Public Sub ShowZusatzStoffe()
        AktuelleKategorie = MittelArt.PsMittelZusatz
        MittelName = Nothing
        Online = True
        HasOnline = True
        Dim View As New fwpZusatzStoffe
        View.DataContext = Me
        View.ShowDialog()
    End Sub

    ''' <summary>
    ''' Loads the lists without filling MittelKategorien; the Boolean argument is not read.
    ''' </summary>
    Public Sub New(Sycn As Boolean)
        Laden()

    End Sub
    ''' <summary>
    ''' Creates an empty PSServerdaten when none exists, so the MittelName lookup later has a
    ''' ServerMittelListe to query.
    ''' </summary>
    Private Sub Laden()
        If DModell.PSServerDaten Is Nothing Then DModell.PSServerDaten = New PSServerdaten
        DatenStand = DModell.PSServerDaten.DatenStand
        SListe = DModell.PSServerDaten.StaerkungsmittelListe
        ZListe = DModell.PSServerDaten.ZusatzstoffListe
    End Sub

    ''' <summary>
    ''' Returns False only when an item was saved. It returns True when the server additive list is
    ''' empty or the name did not enable adding. The MittelName lookup uses the current
    ''' AktuelleKategorie, so the outcome depends on the category set beforehand.
    ''' </summary>
    Public Function SilentAnlegen(Name As String) As Boolean
        If DModell.PSServerDaten.ZusatzstoffListe.Count > 0 Then
            Me.MittelName = Name

            If Me.EinpflegenEnable Then
                OnEinpflegen()
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' SListe and ZListe are filled by Laden, but PListe is not, so the Pflanzenhilfsmittel
    ''' category shows an empty list.
    ''' </summary>
    Private SListe As New List(Of String)
    Private ZListe As New List(Of String)
    Private PListe As New List(Of String)

    Public Property MittelKategorien As New Dictionary(Of Integer, String)
    Private _AktuelleKategorie As Integer
    ''' <summary>
    ''' Changing the category drops the selected server item. Any value other than the two server
    ''' categories falls into the manual branch.
    ''' </summary>
    Public Property AktuelleKategorie As Integer
        Get
            Return _AktuelleKategorie
        End Get
        Set(value As Integer)
            AktuellerStoff = Nothing
            _AktuelleKategorie = value
            If value = MittelArt.Staerkungsmittel Then
                Me.ZweckText = "Allgemeine Gesunderhaltung"
                Me.MittelListe = SListe
                Me.HasOnline = True
                Me.Online = True
                Me.Hand = False
            ElseIf value = MittelArt.PsMittelZusatz Then
                Me.ZweckText = "Haft-/Netzmittel"
                Me.MittelListe = ZListe
                Me.HasOnline = True
                Me.Online = True
                Me.Hand = False
            Else
                Me.ZweckText = "Pflanzenhilfsmittel"
                Me.MittelListe = PListe
                Me.HasOnline = False
                Me.Hand = True
                Me.Online = True
            End If
            ' ZweckText and HasOnline are plain auto properties, and Hand does not notify on its
            ' own, so the bindings are refreshed here.
            Me.OnPropertyChanged("Hand")
            Me.OnPropertyChanged("ZweckText")
            Me.OnPropertyChanged("MittelListe")
            Me.OnPropertyChanged("HasOnline")
            Me.OnPropertyChanged("Online")

            Me.OnPropertyChanged("AktuellerStoff")
        End Set
    End Property

    Public Property EinpflegenEnable As Boolean
    Public Property Treffer As Boolean
    ''' <summary>
    ''' Manual entry needs a name longer than three characters: "ABCD" enables adding and "ABC" does
    ''' not. Otherwise Treffer decides.
    ''' </summary>
    Public Sub EinpfegenPrüfen()
        If Me.Hand AndAlso MittelName IsNot Nothing AndAlso MittelName.Length > 3 Then
            EinpflegenEnable = True
        ElseIf Treffer Then
            EinpflegenEnable = True
        Else
            EinpflegenEnable = False
        End If
        OnPropertyChanged("EinpflegenEnable")
    End Sub

    Private _Hand As Boolean
    ''' <summary>
    ''' Each change re-runs EinpfegenPrüfen, so EinpflegenEnable follows the manual mode.
    ''' </summary>
    Public Property Hand As Boolean
        Get
            Return _Hand
        End Get
        Set(value As Boolean)
            _Hand = value
            EinpfegenPrüfen()
        End Set
    End Property

    Private _Online As Boolean
    ''' <summary>
    ''' Re-checks EinpflegenEnable before notifying the binding.
    ''' </summary>
    Public Property Online As Boolean
        Get
            Return _Online
        End Get
        Set(value As Boolean)
            _Online = value
            EinpfegenPrüfen()
            OnPropertyChanged("Online")
        End Set
    End Property

    Public Property ZweckText As String

    Public Property HasOnline As Boolean = True

    Private _MittelListe As List(Of String)
    Public Property MittelListe As List(Of String)
        Get
            Return _MittelListe
        End Get
        Set(value As List(Of String))
            _MittelListe = value
            OnPropertyChanged("MittelListe")
        End Set
    End Property

    Private _MittelName As String
    ''' <summary>
    ''' For the two server categories, the name must match a server item of the same
    ''' Wirkbereichswert exactly, ignoring case. With duplicates, the one with the latest
    ''' Zulassungsende is taken, and EinpflegenEnable is True only when a match was found.
    ''' </summary>
    Public Property MittelName As String
        Get
            Return _MittelName
        End Get
        Set(value As String)
            _MittelName = value
            AktuellerStoff = Nothing
            If _MittelName IsNot Nothing Then
                If _AktuelleKategorie = MittelArt.Staerkungsmittel Or _AktuelleKategorie = MittelArt.PsMittelZusatz Then
                    Dim Query = From SMittel In DModell.PSServerDaten.ServerMittelListe Where SMittel.Wirkbereichswert = _AktuelleKategorie AndAlso SMittel.Name.ToLower = value.ToLower Order By SMittel.Zulassungsende Descending
                    If Query IsNot Nothing AndAlso Query.Count > 0 Then
                        AktuellerStoff = Query(0)
                    End If
                    If AktuellerStoff IsNot Nothing Then
                        EinpflegenEnable = True
                    Else
                        EinpflegenEnable = False
                    End If
                ElseIf _AktuelleKategorie = MittelArt.Pflanzenhilfsmittel Then
                    ' Trims first, so " ab " becomes "ab" and leaves adding disabled.
                    If _MittelName.Trim.Length > 3 Then EinpflegenEnable = True Else EinpflegenEnable = False
                Else
                    EinpflegenEnable = False
                End If
            Else
                EinpflegenEnable = False
            End If
            ' Notifies after every assignment, including Nothing, so the button and details
            ' refresh even when the result is unchanged.
            OnPropertyChanged("EinpflegenEnable")
            OnPropertyChanged("AktuellerStoff")
            OnPropertyChanged("Treffer")
        End Set
    End Property

    Private _AktuellerStoff As PSMittelServer
    Public Property AktuellerStoff As PSMittelServer
        Get
            Return _AktuellerStoff
        End Get
        Set(value As PSMittelServer)
            _AktuellerStoff = value
        End Set
    End Property
    ''' <summary>
    ''' Id for the next manual item; a new one is taken after each manual save, so the next entry
    ''' in the same dialog becomes a new item.
    ''' </summary>
    Public HandID As Guid = Guid.NewGuid

    Private DatenStand As Date
    ''' <summary>
    ''' Either builds a manual item or copies the selected server item into the local list, then
    ''' saves it and resets the input.
    ''' </summary>
    Public Sub OnEinpflegen()

        Dim PsMittel As PsMittel = Nothing
        If Me.Hand Then
            ' Looks up HandID first, so a second save before a new id is taken updates the same
            ' item. A new item gets element 1 of DosierEH and PreisEH as default units, and its
            ' generated id is replaced by HandID.
            PsMittel = DModell.Betriebsmittel.Pflanzenschutzmittel.GetElement(HandID)
            If PsMittel Is Nothing Then
                PsMittel = New PsMittel(DModell.Betriebsmittel.Pflanzenschutzmittel)
                PsMittel.CreateNewId()
                PsMittel.Id = HandID
                PsMittel.DosierEH = CType(DModell.Stammdaten.DosierEH.GetElement(1), Einheit)
                PsMittel.PreisEH = CType(DModell.Stammdaten.PreisEH.GetElement(1), Einheit)
            End If
            PsMittel.Name = Me.MittelName
            ' A manual item refers to itself as its reference item.
            PsMittel.ReferenzMittelId = PsMittel.Id
            PsMittel.WirkbereichsWert = _AktuelleKategorie

        Else
            ' Needs AktuellerStoff, which the MittelName setter sets when a match enables adding.
            ' The server row is read by that item's Id.
            Dim SQL = String.Format("SELECT * FROM PSMittel.psmittel WHERE Id ='{0}'", AktuellerStoff.Id)
            Dim Result As DataTable = DModell.Query(New Datenmodel.Datenbank.Query(SQL, DatenbankArt.SERVER, Nothing, False), False, False)
            If Result IsNot Nothing AndAlso Result.Rows.Count > 0 Then
                Dim Row As DataRow = Result.Rows(0)
                ' Reuses the local item when its Id is already in PSListe. Otherwise it builds one
                ' from the row and marks it for insertion.
                If Not DModell.Betriebsmittel.Pflanzenschutzmittel.PSListe.ContainsKey(Guid.Parse(Row("Id"))) Then
                    PsMittel = CType(DModell.Betriebsmittel.Pflanzenschutzmittel.createElement(New Datenmodel.Betriebsmittel.PsMittel(DModell.Betriebsmittel.Pflanzenschutzmittel), Row), Datenmodel.Betriebsmittel.PsMittel)
                    PsMittel.Insert = True
                Else
                    PsMittel = DModell.Betriebsmittel.Pflanzenschutzmittel.PSListe(Guid.Parse(Row("Id")))
                End If
                ' Zulassungsende is copied only when the column holds a value, so a DBNull keeps
                ' the item's previous date.
                If Not IsDBNull(Row("Zulassungsende")) Then PsMittel.Zulassungsende = CDate(Row("Zulassungsende"))
                PsMittel.ReferenzMittel = PsMittel
            End If
        End If

        ' When no row was found, PsMittel stays Nothing and nothing is saved or reset.
        If PsMittel IsNot Nothing Then
            PsMittel.Speichern(True, True, Nothing)
            ' Takes a new id so the next manual entry becomes a new item.
            If Me.Hand Then HandID = Guid.NewGuid
            EinpflegenEnable = False
            OnPropertyChanged("EinpflegenEnable")
            ' Setting MittelName to Nothing also clears AktuellerStoff and raises
            ' EinpflegenEnable, AktuellerStoff and Treffer through its setter.
            MittelName = Nothing
            AktuellerStoff = Nothing
            OnPropertyChanged("Hand")
            OnPropertyChanged("Online")
            OnPropertyChanged("AktuellerStoff")
            OnPropertyChanged("MittelName")
        End If

    End Sub
End Class
End Namespace
