' A single crop row with its area, its documented yield and a user's own yield text. Two setters
' derive state from their input: KulturKey sets Bereich, and EigenErtrag sets Modell. The Show
' flags decide whether the documented yield is displayed, and only do so when IstKeinRaufutter is
' true. GroupKey joins name, use number and biogas flag so that matching rows fall together.
Imports Datenmodel, ImExport.Rueckspeicherung

Namespace Bilanzen : Public Class VmKulturErtrag
    Inherits ViewModelMaster
    Public Property BioGas As Boolean

    Public Property IstStillgelgt As Boolean
    Private _KulturKey As String

    Public Property KulturKey As String
        Get
            Return _KulturKey
        End Get
        Set(value As String)
            _KulturKey = value
            ' Only the key "hopfe" assigns Bereich, setting it to "O" so that IstOGS becomes true.
            ' Any other key leaves Bereich as it was.
            If value = "hopfe" Then Bereich = "O"
        End Set
    End Property
    Public Property KulturName As String
    Public Property Fläche As Double
    Public Property DokuErtrag As Double?
    Private _EigenErtrag As String
    Public Property EigenErtrag As String
        Get
            Return _EigenErtrag
        End Get
        Set(value As String)
            _EigenErtrag = value
            ' Numeric text such as "45.5" selects Eigenwert, while empty or non-numeric text
            ' selects Standard. Both go through the Modell setter, which raises the change
            ' notification.
            If IsNumeric(_EigenErtrag) Then Modell = ErtragsOptionen.Eigenwert Else Modell = ErtragsOptionen.Standard
        End Set
    End Property

    Public ReadOnly Property ShowDokuErtrag As Boolean
        Get
            ' This and ShowKeinDokuErtrag are opposites while IstKeinRaufutter is true, and both
            ' are false otherwise.
            If IstKeinRaufutter Then Return DokuErtrag.HasValue Else Return False
        End Get
    End Property
    Public Property IstKeinRaufutter As Boolean = True

    Public ReadOnly Property ShowKeinDokuErtrag As Boolean
        Get
            If IstKeinRaufutter Then Return Not DokuErtrag.HasValue Else Return False
        End Get
    End Property

    Private _Modell As ErtragsOptionen
    Public Property Modell As ErtragsOptionen
        Get
            Return _Modell
        End Get
        Set(value As ErtragsOptionen)
            _Modell = value
            OnPropertyChanged("Modell")
        End Set
    End Property

    Public Property Nutzung As String

    Public ReadOnly Property IstOGS As Boolean
        Get
            Return Bereich = "O" OrElse Bereich = "G"
        End Get
    End Property
    Public Property Bereich As Char
    Friend NutzNummer As Integer
    Public ReadOnly Property GroupKey As String
        Get
            ' For example, name "Weizen", NutzNummer 1 and BioGas True give "Weizen1True".
            Return KulturName & NutzNummer & BioGas.ToString
        End Get
    End Property

    Public ReadOnly Property NutzungStr
        Get
            ' Any non-zero use number is labelled as a follow-up use.
            If NutzNummer = 0 Then Return "" Else Return "Folge"
        End Get
    End Property


End Class
End Namespace
