' Two data holders with no logic of their own. The first carries a user's credentials, name,
' email, id, four boolean access flags and an edit mode. The second carries two integers and seven
' boolean switches.
Imports Datenmodel.Stammdaten

Public Class UserLoginData
    Inherits SharedTypeMaster

    Property UserName As String

    Property Password As String
    Property Vorname As String
    Property Nachname As String
    Property Email As String
    Property UserId As Long
    Property Flotte As Boolean
    Property App As Boolean
    Property Tracking As Boolean
    Property Auftrag As Boolean
    ''' <summary>
    ''' EditModi is resolved through the Stammdaten import above.
    ''' </summary>
    Property Modus As EditModi
End Class
Public Class NeuMandantenRechte
    Inherits SharedTypeMaster

    Property Betrieb As Integer
    Property NeuMitProfil As Boolean
    Property AlleDatenOnline As Boolean
    Property AutoDok As Boolean
    Property Multibetrieb As Boolean
    Property Betriebsanzahl As Integer
    Property WDVO As Boolean
    Property OGS As Boolean
    Property AppLogin As Boolean
End Class
