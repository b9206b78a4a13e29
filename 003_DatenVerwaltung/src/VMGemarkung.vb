' Edits one Gemarkung record behind a form validated through IDataErrorInfo. Data must be set
' before any property is read. Nummer buffers the typed text and stores only numeric input. The
' indexer checks name, number and federal state, and DatenOK combines the three resulting flags.
Imports System.ComponentModel

Public Class VMGemarkung
    Inherits ViewModellMaster
    Implements IDataErrorInfo

    ''' <summary>
    ''' Lists every LaenderEnum value in declaration order, for a selection list.
    ''' </summary>
    Public ReadOnly Property EnumLaender As IEnumerable(Of LaenderEnum)
        Get
            Return [Enum].GetValues(GetType(LaenderEnum)).Cast(Of LaenderEnum)
        End Get
    End Property

    Property Data As Datenmodel.GrundDaten.Gemarkungen.Gemarkung
    Private _Nummer As String
    Private bName As Boolean
    Private bNummer As Boolean
    Private bBland As Boolean

    Property Name As String
        Get
            Return Data.Name
        End Get
        Set(value As String)
            Data.Name = value
        End Set
    End Property
    Property Nummer As String
        Get
            ' If the record number is 0, the buffer stays empty and an empty value is returned.
            If String.IsNullOrWhiteSpace(_Nummer) AndAlso Data.GemarkungsNr <> 0 Then

                _Nummer = Data.GemarkungsNr
            End If
            Return _Nummer
        End Get

        Set(value As String)
            _Nummer = value

            If IsNumeric(value) Then Data.GemarkungsNr = value
        End Set
    End Property
    ''' <summary>
    ''' Stored in the record as Bundesland and cast back to LaenderEnum on read.
    ''' </summary>
    Public Property Land As LaenderEnum
        Get
            Return CType(Data.Bundesland, LaenderEnum)
        End Get
        Set(value As LaenderEnum)
            Data.Bundesland = value
        End Set
    End Property
    Public ReadOnly Property DatenOK As Boolean
        Get
            Return bName And bNummer And bBland
        End Get
    End Property

    Default ReadOnly Property Item(columnname As String) As String Implements IDataErrorInfo.Item
        Get
            Dim ErrorMessage As String = ""
            Select Case columnname
                Case "Name"
                    ' Requires at least three characters, so "AB" is rejected.
                    If Not String.IsNullOrEmpty(Name) AndAlso Name.Length > 2 Then
                        bName = True
                    Else
                        ErrorMessage = "Bezeichnung erforderlich"
                        bName = False

                    End If
                Case "Nummer"
                    ' Unlike VMFlurstueck, this check uses the buffered text. "99" fails and "100"
                    ' passes. OrElse skips CDbl for non-numeric text.
                    If Not IsNumeric(Nummer) OrElse CDbl(Nummer) < 100 Then
                        ErrorMessage = "Nummer erforderlich"
                        bNummer = False
                    Else
                        bNummer = True
                    End If
                Case "Land"
                    ' The enum value 0 counts as "no state chosen".
                    If Land = 0 Then
                        ErrorMessage = "Land festlegen"
                        bBland = False
                    Else
                        bBland = True
                    End If
            End Select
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
