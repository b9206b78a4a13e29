' View model for editing one employee record: it validates fields through IDataErrorInfo, manages
' app, auto-documentation and fleet login settings, and changes the online password. WPF bindings
' query Item or ItemCheck for each column. Those calls set the private b-flags, and DatenOK
' combines them. Checking a user name calls the server, which raises UserName again, and the next
' Item query reads the result. Daten and WebData must be assigned before bindings read the
' dependent properties, because those properties dereference them directly. vmMitarbeiterDaten
' pairs a record with its web data and raises change notifications when either is replaced.
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.Stuff

Namespace MitarbeiterVerwaltung

Public Class vmMitarbeiter : Inherits ViewModellMaster : Implements System.ComponentModel.IDataErrorInfo


    Public Property Daten As Datenmodel.GrundDaten.Mitarbeitende.Mitarbeiter
    Public Sub New()
        IstBetrieb = True
        PasswortText = "Passwort ändern"
        OnlineNameGesperrt = False
        CheckName = ""
        ' FunktionsView shows the MitarbeiterFunktion list through FunktionFilter, so only
        ' elements whose Id is in FilterWerte appear.
        FunktionsView = New ListCollectionView(DModell.Stammdaten.MitarbeiterFunktion.GetList)
        Dim MFF As New FunktionFilter
        FunktionsView.Filter = AddressOf MFF.Filter

    End Sub
    Private _Modus As MAEditModi
    Public Property Modus As MAEditModi
        Get
            Return _Modus
        End Get
        Set(value As MAEditModi)
            _Modus = value
            OnPropertyChanged("Modus")
        End Set
    End Property

    Public Property FunktionsView As ListCollectionView
    'Filter für die Funktionen
    Private Class FunktionFilter
        ''' <summary>
        ''' An element with Id 3 is hidden, and any item that is not a StammdatenElement is
        ''' rejected.
        ''' </summary>
        Dim FilterWerte As New List(Of Integer)({1, 2, 4})
        Public Function Filter(ByVal item As Object) As Boolean
            Dim MF As Stammdaten.StammdatenMaster.StammdatenElement = TryCast(item, Stammdaten.StammdatenMaster.StammdatenElement)
            If MF IsNot Nothing Then
                Return FilterWerte.Contains(MF.Id)
            End If
            Return False
        End Function
    End Class

    ''' <summary>
    ''' These flags start False, so DatenOK stays False until each relevant column has been
    ''' validated at least once.
    ''' </summary>
    Dim bName As Boolean
    Dim bVorname As Boolean
    Dim bOnline As Boolean
    Dim bUser As Boolean
    Dim bPWD As Boolean


    ''' <summary>
    ''' Only "Name" and "Vorname" are checked; any other column name returns an empty message and
    ''' leaves the flags unchanged, but DatenOK is still raised.
    ''' </summary>
    Public Function ItemCheck(ByVal columName As String) As String
        Dim Meldung As String = ""
        Select Case columName
            Case "Name"
                bName = Prüfen.WertCheck(Daten.Kontakt.Name, Meldung, 3, False, False, Nothing, 0, False)
            Case "Vorname"
                bVorname = Prüfen.WertCheck(Daten.Kontakt.Vorname, Meldung, 3, False, False, Nothing, 0, False)
        End Select
        OnPropertyChanged("DatenOK")
        Return Meldung
    End Function


    ''' <summary>
    ''' With no employee marked IstAdmin this returns True even when nobody is logged in; a
    ''' LogedUser of Nothing makes the ?. expression Nothing, which If treats as False.
    ''' </summary>
    Public ReadOnly Property UserIstAdmin As Boolean
        Get
            If DModell.LogedUser?.IstAdmin Then Return True
            Return Not AdminIstVorhanden
        End Get
    End Property

    Public ReadOnly Property AdminIstVorhanden As Boolean
        Get
            Return DModell.Grunddaten.Mitarbeiter.MitarbeiterListe.Values.Where(Function(M) M.IstAdmin).Count > 0
        End Get
    End Property

    Public ReadOnly Property IstAngemeldeterUser As Boolean
        Get
            Return If(DModell.LogedUser Is Nothing, False, Daten.Id = DModell.LogedUser.Id)
        End Get
    End Property

    ''' <summary>
    ''' Once an admin exists, this is False when nobody is logged in (TestID becomes True) or when
    ''' the record belongs to the logged-in user, and True otherwise.
    ''' </summary>
    Public ReadOnly Property AllowEditAdmin As Boolean
        Get
            Dim TestID As Boolean?
            If AdminIstVorhanden Then
                TestID = If(DModell.LogedUser Is Nothing, True, Daten.Id = DModell.LogedUser.Id)
                Return Not TestID
            End If
            Return True
        End Get
    End Property


    Public Property IstBetrieb As Boolean

    Public Property PSberechtigt As Boolean
        Get
            Return Daten.PSRecht
        End Get
        Set(value As Boolean)
            Daten.PSRecht = value
            OnPropertyChanged("ZeigePS")
        End Set
    End Property

    Public ReadOnly Property ZeigePS As Boolean
        Get
            Return Daten.PSRecht
        End Get
    End Property
    ''' <summary>
    ''' The login flags count only while ShowLogin is True; with no web feature selected, a valid
    ''' Name and Vorname are enough.
    ''' </summary>
    Public ReadOnly Property DatenOK As Boolean
        Get
            ' Evaluates as bName And bVorname And (Not ShowLogin OrElse (bUser And bPWD)).
            Return bName And bVorname And (Not ShowLogin OrElse (bUser And bPWD))
        End Get
    End Property

#Region "WebData"

    Public Property WebZeitPflicht As Boolean
    Public Property WebPreisAnzeigen As Boolean
    Public Property WebPreisPflicht As Boolean
        Get
            ' The setter stores nothing, so this value always comes from
            ' Daten.Rechte.PreisePflicht.
            Return Daten.Rechte.PreisePflicht
        End Get
        Set(value As Boolean)
        End Set
    End Property
    Public Property Auftrag As Boolean

    Public Property WebData As MAWebDaten

    Public Property PasswortÄnderbar As Boolean
    Public Property PWDOK As Boolean



    ''' <summary>
    ''' UserPWD and UserName pass straight through to WebData, so WebData must not be Nothing when
    ''' they are bound.
    ''' </summary>
    Public Property UserPWD As String
        Get
            Return WebData.UserPW
        End Get
        Set(value As String)
            WebData.UserPW = value
        End Set
    End Property

    Public Property UserName As String
        Get
            Return WebData.UserName
        End Get
        Set(value As String)
            WebData.UserName = value
        End Set
    End Property

    Public Property App As Boolean?
        Get
            ' While AllowApp is False the getter returns Nothing instead of the stored HatWeb.
            If AllowApp Then
                Return WebData.HatWeb
            End If
            Return Nothing
        End Get
        Set(value As Boolean?)
            ' Both display flags are cleared first and set again only for True with matching
            ' configuration. A Nothing value keeps HatWeb but still clears both flags.
            ZeigeFlotte = False
            ZeigeAutoDok = False
            If value IsNot Nothing Then
                WebData.HatWeb = CBool(value)
                If value Then
                    If DModell.ProgrammConfig.AutoDoku Then ZeigeAutoDok = True
                    If DModell.ProgrammConfig.FlottenKanäle > 0 Then ZeigeFlotte = True
                End If
            End If
            ' This is recomputed from the stored HatWeb, so it also holds after a Nothing
            ' assignment; for example, HatWeb True with FlottenKanäle 2 gives True.
            AllowFlotte = WebData.HatWeb And DModell.ProgrammConfig.FlottenKanäle > 0
            OnPropertyChanged("AllowFlotte")
            OnPropertyChanged("ZeigeFlotte")
            OnPropertyChanged("ZeigeAutoDok")
            PropLogChanged()
        End Set
    End Property
    Public Property ZeigeFlotte As Boolean
    Public Property ZeigeAutoDok As Boolean

    ''' <summary>
    ''' Raising UserPWD and UserName makes the bindings query Item again, so the login fields are
    ''' revalidated whenever a web feature toggles.
    ''' </summary>
    Private Sub PropLogChanged()
        OnPropertyChanged("ShowLogin")
        OnPropertyChanged("UserPWD")
        OnPropertyChanged("UserName")
    End Sub

    Public Property AutoDok As Boolean?
        Get
            ' Unlike Flotte, this getter is gated by AllowAutoDok.
            If AllowAutoDok Then
                Return WebData.HatAutoDok
            End If
            Return Nothing
        End Get
        Set(value As Boolean?)
            If value IsNot Nothing Then
                WebData.HatAutoDok = CBool(value)
            End If
            PropLogChanged()
        End Set
    End Property

    Public Property Flotte As Boolean?
        Get
            Return WebData.HatFlotte
        End Get
        Set(value As Boolean?)
            If value IsNot Nothing Then
                WebData.HatFlotte = CBool(value)
            End If
            PropLogChanged()
        End Set
    End Property

    Public Property AllowApp As Boolean
    Public Property AllowAutoDok As Boolean
    Public Property AllowFlotte As Boolean
    Public Property HatteKeinWeb As Boolean

    Public ReadOnly Property ShowLogin As Boolean
        Get
            ' Any one of the three web features requires a login name and a password.
            If WebData.HatFlotte Or WebData.HatAutoDok Or WebData.HatWeb Then
                Return True
            End If
            Return False
        End Get
    End Property

    Public Property PasswortText As String
    Public Property ÄnderePasswort As Boolean
    ''' <summary>
    ''' Works as a two-step toggle: the first call clears the password for entry, and the second
    ''' posts it with the converted user Id to User/PostLogin, then masks the field.
    ''' </summary>
    Public Sub OnPasswortÄndern()
        If Not ÄnderePasswort Then
            ÄnderePasswort = True
            PasswortText = "Passwort übertragen"
            UserPWD = ""
            OnPropertyChanged("UserPWD")
            OnPropertyChanged("ÄnderePasswort")
            OnPropertyChanged("PasswortText")
        Else
            Dim TransferData As New UserLoginData With {.Password = UserPWD, .UserId = CLng(KeyFunktionen.GetValueFromUUID(Daten.Id.Value)), .UserName = UserName, .Modus = EditModi.Update}

            Http.postHttp("User/PostLogin", TransferData.toJson, True, Nothing)
            ÄnderePasswort = False
            PasswortText = "Passwort ändern"
            ' The mask is six characters long, so it passes the length check in Item.
            UserPWD = "••••••"
            OnPropertyChanged("UserPWD")
            OnPropertyChanged("ÄnderePasswort")
            OnPropertyChanged("PasswortText")
        End If
    End Sub
    Public Property RechteView As ListCollectionView

    ''' <summary>
    ''' NameOnlinePrüfung is True while a looked-up name's result is waiting to be consumed by the
    ''' next UserName query.
    ''' </summary>
    Private NameOnlinePrüfung As Boolean
    Public Property OnlineNameGesperrt As Boolean


    ''' <summary>
    ''' CheckName holds the last name sent for lookup, so an unchanged name is not sent again.
    ''' </summary>
    Dim CheckName As String

    ''' <summary>
    ''' UserName is checked only when HatteKeinWeb is True; otherwise bUser is simply True. Names
    ''' need at least five characters. For example, a new "meier1" triggers a lookup, and that query
    ''' returns no message. The re-raised UserName then sets bUser from OnlineNameGesperrt.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal columnName As String) As String Implements System.ComponentModel.IDataErrorInfo.Item
        Get
            Dim Meldung As String = ""

            Select Case columnName
                Case "UserName"
                    If HatteKeinWeb Then
                        If Not String.IsNullOrWhiteSpace(UserName) Then
                            If UserName.Length > 4 Then
                                If NameOnlinePrüfung Then
                                    NameOnlinePrüfung = False
                                    bUser = Not OnlineNameGesperrt
                                    If bUser = False Then Meldung = "Loginname bereits vergeben"
                                    OnPropertyChanged("OnlineNameGesperrt")
                                Else
                                    If Not CheckName = UserName Then
                                        CheckName = UserName
                                        NameOnlinePrüfung = True
                                        OnCheckLoginVergeben()
                                    End If
                                End If
                            Else
                                bUser = False
                                Meldung = "Loginname eintragen / zu kurz"
                            End If
                        Else
                            bUser = False
                            Meldung = "Loginname eintragen / zu kurz"
                        End If
                    Else
                        bUser = True
                    End If
                Case "UserPWD"
                    If Not String.IsNullOrWhiteSpace(UserPWD) AndAlso UserPWD.Length > 4 Then
                        bPWD = True
                        PWDOK = True
                    Else
                        bPWD = False
                        PWDOK = False
                        Meldung = "Passwort eintragen / zu kurz"
                    End If
            End Select
            ' DatenOK and PWDOK are raised on every query, whatever the column.
            OnPropertyChanged("DatenOK")
            OnPropertyChanged("PWDOK")
            Return Meldung
        End Get
    End Property

    Private Sub OnCheckLoginVergeben()
        ' Result is used directly after the call. On a non-OK status nothing changes and no
        ' notification is raised, so the pending check is consumed later with the old
        ' OnlineNameGesperrt.
        Dim Result = Http.getHttp("User/ExistLogin?Loginname=" & Uri.EscapeDataString(UserName), Nothing, True, Nothing)
        If Result.status = HttpStatus.OK Then
            OnlineNameGesperrt = CBool(Result.data)
            OnPropertyChanged("UserName")
            OnPropertyChanged("OnlineNameGesperrt")
        End If

    End Sub
#End Region
    Public ReadOnly Property [Error] As String Implements System.ComponentModel.IDataErrorInfo.Error
        Get
            ' Only per-column messages are reported.
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' RechteView must already be assigned, otherwise setting Filter fails.
    ''' </summary>
    Friend Sub RechteFiltern()
        Dim RF As New RechteFilter()
        RechteView.Filter = AddressOf RF.Filter
    End Sub

    Private Class RechteFilter : Inherits ViewModellMaster
        Public Function Filter(ByVal item As Object) As Boolean
            Dim RG As GrundDaten.Mitarbeitende.RechteGruppe = TryCast(item, GrundDaten.Mitarbeitende.RechteGruppe)
            If RG IsNot Nothing Then
                ' Groups in the "AG" and "WE" areas appear only when the matching setting is on;
                ' every other area is shown, and non-RechteGruppe items are hidden.
                Select Case RG.Bereich
                    Case "AG" : Return DModell.AktuelleSettings.ArtenreichesGruenland
                    Case "WE" : Return DModell.AktuelleSettings.WeideHaltung
                    Case Else : Return True
                End Select
            End If
            Return False
        End Function
    End Class
End Class

Public Class vmMitarbeiterDaten : Inherits ViewModellMaster

    Private _Daten As Datenmodel.GrundDaten.Mitarbeitende.Mitarbeiter
    ''' <summary>
    ''' WebData starts as an empty MAWebDaten, so it is not Nothing unless it is explicitly
    ''' replaced.
    ''' </summary>
    Private _WebData As New MAWebDaten
    Public Property Daten As Datenmodel.GrundDaten.Mitarbeitende.Mitarbeiter
        Get
            Return _Daten
        End Get
        Set(value As Datenmodel.GrundDaten.Mitarbeitende.Mitarbeiter)
            _Daten = value
            OnPropertyChanged("Daten")
        End Set
    End Property
    Public Property WebData As MAWebDaten
        Get
            Return _WebData
        End Get
        Set(value As MAWebDaten)
            _WebData = value
            OnPropertyChanged("WebData")
        End Set
    End Property
    Public Property Löschbar As Boolean = False
End Class
End Namespace
