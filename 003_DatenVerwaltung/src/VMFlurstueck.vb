' Wraps one Flurstueck record for an edit form and validates it through IDataErrorInfo. Daten must
' be assigned before any other member is read, because every property reads or writes that record.
' The area and number properties keep the user's raw text in private buffers and copy it into the
' record only when it is numeric. The indexer checks the record's stored values one column at a
' time and sets a flag per column. DatenOK is the AND of all seven flags, and every indexer call
' raises a change notification for it.
Imports Datenmodel.GrundDaten.Flurstuecke
Imports System.ComponentModel

Imports System.Windows.Data
Imports Datenmodel.GrundDaten.Gemarkungen
Imports Datenmodel.GrundDaten.Eigentuemer

Public Class VMFlurstueck
    Inherits ViewModellMaster
    Implements IDataErrorInfo
    Public Property GMView As ListCollectionView
    Public Property EGView As ListCollectionView

    ''' <summary>
    ''' Used by fwpFlurstück to open the Gemarkung and owner editors from this dialog.
    ''' </summary>
    Public Parent As FlurstueckeVW
    Private _Daten As Flurstueck

    ''' <summary>
    ''' The setter routes the record's owner through Eigner so that PachtInfos matches the newly
    ''' loaded record.
    ''' </summary>
    Property Daten As Flurstueck
        Get
            Return _Daten
        End Get
        Set(value As Flurstueck)
            _Daten = value
            Eigner = _Daten.Eigentuemer
        End Set
    End Property
    ''' <summary>
    ''' Set only by the Eigner setter. It is True when the owner's EigentumTyp is 0, and False for
    ''' any other type or for no owner.
    ''' </summary>
    Public Property PachtInfos As Boolean
    ''' <summary>
    ''' Text buffers hold what the user typed, even non-numeric text such as "12a", while the record
    ''' keeps the last numeric value.
    ''' </summary>
    Private _KFläche As String
    Private _Fläche As String
    Private _NutzFläche As String
    Private _FSNummer As String

    ''' <summary>
    ''' Each flag is written only by the indexer case for its column. They start False, so DatenOK
    ''' stays False until every column has been validated successfully.
    ''' </summary>
    Private bNummer As Boolean
    Private bBFläche As Boolean
    Private bName As Boolean
    Private bNFläche As Boolean
    Private bKFläche As Boolean
    Private bGemarkung As Boolean
    Private bEigner As Boolean

    Property Name As String
        Get
            Return Daten.Name
        End Get
        Set(value As String)
            Daten.Name = value
        End Set
    End Property

    ''' <summary>
    ''' The getter fills the empty buffer lazily from the record. For example, a stored 1250.5 is
    ''' returned as "1250.5". If the record holds 0, the buffer stays empty and nothing is shown.
    ''' The setter raises notifications for Fläche and NutzFläche because their checks compare
    ''' against this cadastral area.
    ''' </summary>
    Property KatasterFläche As String
        Get
            If String.IsNullOrWhiteSpace(_KFläche) And Daten.KatasterFlaeche <> 0 Then
                _KFläche = Daten.KatasterFlaeche
            End If
            Return _KFläche
        End Get
        Set(value As String)
            _KFläche = value
            If IsNumeric(_KFläche) Then Daten.KatasterFlaeche = _KFläche
            OnPropertyChanged("Fläche")
            OnPropertyChanged("NutzFläche")
        End Set
    End Property

    ''' <summary>
    ''' Same buffering as KatasterFläche. Changing the gross area re-notifies NutzFläche, whose
    ''' check compares against it.
    ''' </summary>
    Property Fläche As String
        Get
            If String.IsNullOrWhiteSpace(_Fläche) And Daten.BruttoFlaeche <> 0 Then
                _Fläche = Daten.BruttoFlaeche
            End If
            Return _Fläche
        End Get
        Set(value As String)
            _Fläche = value
            If IsNumeric(_Fläche) Then Daten.BruttoFlaeche = _Fläche
            OnPropertyChanged("NutzFläche")
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other area setters, this one raises no notifications for dependent fields.
    ''' </summary>
    Property NutzFläche As String
        Get
            If String.IsNullOrWhiteSpace(_NutzFläche) And Daten.NutzFlaeche <> 0 Then

                _NutzFläche = Daten.NutzFlaeche
            End If
            Return _NutzFläche
        End Get
        Set(value As String)
            _NutzFläche = value
            If (IsNumeric(_NutzFläche)) Then
                Daten.NutzFlaeche = _NutzFläche
            End If
        End Set
    End Property

    ''' <summary>
    ''' A non-numeric entry stays only in the buffer, and the record keeps its previous number.
    ''' </summary>
    Property FSNummer As String
        Get
            If String.IsNullOrWhiteSpace(_FSNummer) And Daten.FlurstuecksNr <> 0 Then
                _FSNummer = Daten.FlurstuecksNr
            End If
            Return _FSNummer
        End Get
        Set(value As String)
            _FSNummer = value
            If IsNumeric(_FSNummer) Then
                Daten.FlurstuecksNr = value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Typed as Object so a bound selection can be assigned directly; the value is converted on
    ''' assignment to the record's owner.
    ''' </summary>
    Property Eigner As Object
        Get
            Return Daten.Eigentuemer
        End Get
        Set(value As Object)
            Daten.Eigentuemer = value
            If Daten.Eigentuemer IsNot Nothing AndAlso Daten.Eigentuemer.EigentumTyp = 0 Then
                PachtInfos = True
            Else
                PachtInfos = False
            End If
            OnPropertyChanged("PachtInfos")
        End Set
    End Property

    ''' <summary>
    ''' Typed as Object like Eigner and passed straight to the record.
    ''' </summary>
    Property Gemarkung As Object
        Get
            Return Daten.Gemarkung
        End Get
        Set(value As Object)
            Daten.Gemarkung = value
        End Set
    End Property
    ''' <summary>
    ''' Reflects only the flags' state after the most recent indexer calls, not a fresh check.
    ''' </summary>
    Public ReadOnly Property DatenOK As Boolean
        Get
            Return bNummer And bName And bBFläche And bNFläche And bGemarkung And bEigner And bKFläche
        End Get
    End Property
    ''' <summary>
    ''' Checks use the record, not the text buffers. Text such as "abc" therefore passes if an
    ''' earlier valid number is stored. Unknown column names return "" and leave every flag
    ''' unchanged.
    ''' </summary>
    Default ReadOnly Property Item(columnname As String) As String Implements IDataErrorInfo.Item
        Get
            Dim ErrorMessage As String = ""
            Select Case columnname
                Case "Name"
                    If String.IsNullOrWhiteSpace(Name) Then
                        ErrorMessage = "Eingabe erforderlich"
                        bName = False
                    Else
                        bName = True
                    End If

                Case "FSNummer"
                    If Daten.FlurstuecksNr = 0 Then
                        ErrorMessage = "Eingabe erforderlich"
                        bNummer = False
                    Else
                        bNummer = True
                    End If

                ' Example: with gross 1000, cadastral 950 and usable area 980, the first size test
                ' passes (980 ≤ 1000). The rounded test then fails (980 > 950), giving "Fläche zu
                ' groß".
                Case "NutzFläche"
                    If Daten.NutzFlaeche = 0 Then
                        ErrorMessage = "Eingabe erforderlich"
                        bNFläche = False
                    ElseIf Daten.NutzFlaeche > Daten.BruttoFlaeche Then
                        ErrorMessage = "Fläche zu groß"
                        bNFläche = False
                    ElseIf Math.Round(Daten.NutzFlaeche, 2) > Math.Round(Daten.KatasterFlaeche, 2) Then
                        ErrorMessage = "Fläche zu groß"
                        bNFläche = False
                    Else
                        bNFläche = True
                    End If
                Case "Fläche"
                    If Daten.BruttoFlaeche = 0 Then
                        ErrorMessage = "Eingabe erforderlich"
                        bBFläche = False
                    ElseIf Math.Round(Daten.BruttoFlaeche, 2) > Math.Round(Daten.KatasterFlaeche, 2) Then
                        ErrorMessage = "Fläche zu groß"
                        bBFläche = False
                    Else
                        bBFläche = True
                    End If
                Case "Gemarkung"
                    If Daten.Gemarkung Is Nothing Then
                        ErrorMessage = "Eingabe erforderlich"
                        bGemarkung = False
                    Else
                        bGemarkung = True
                    End If

                Case "Eigner"
                    If Daten.Eigentuemer Is Nothing Then
                        ErrorMessage = "Eingabe erforderlich"
                        bEigner = False
                    Else
                        bEigner = True
                    End If
                Case "KatasterFläche"
                    If Daten.KatasterFlaeche = 0 Then
                        ErrorMessage = "Eingabe erforderlich"
                        bKFläche = False
                    Else
                        bKFläche = True
                    End If


            End Select
            ' Raised after every check so that bindings on DatenOK re-read the combined flag.
            OnPropertyChanged("DatenOK")
            Return ErrorMessage
        End Get
    End Property

    Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
        Get
            Throw New NotImplementedException()
        End Get
    End Property
End Class
