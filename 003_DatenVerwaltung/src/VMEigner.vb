' View model for editing an Eigner that validates the contact name and an optional IBAN through
' IDataErrorInfo and combines both results in DatenOK. The IBAN is checked with the mod-97
' check-digit rule. Because the resulting digit string is too long for a Long, the remainder comes
' from string-based long division.
Imports System.ComponentModel
Imports Datenmodel.GrundDaten.Eigentuemer

Public Class VMEigner
    Inherits ViewModellMaster
    Implements IDataErrorInfo
    Public Property Daten As Eigner
    Public Property Name As String
        Get
            Name = Daten.Kontakt.Name
        End Get
        Set(value As String)
            Daten.Kontakt.Name = value
        End Set
    End Property
    Private _IBAN As Object
    ''' <summary>
    ''' The typed text, spaces included, is cached for display, while the stored IBAN has its spaces
    ''' removed; the getter reloads from Daten whenever the cache is blank.
    ''' </summary>
    Public Property IBAN As String
        Get
            If String.IsNullOrWhiteSpace(_IBAN) Then
                _IBAN = Daten.IBAN
            End If
            Return _IBAN
        End Get
        Set(value As String)
            _IBAN = value
            Daten.IBAN = value.Replace(" ", "")
        End Set
    End Property

    Dim bName As Boolean
    Dim bIBAN As Boolean

    ''' <summary>
    ''' False until both Name and IBAN have been validated once, because both flags start False; a
    ''' blank IBAN counts as valid.
    ''' </summary>
    Public ReadOnly Property DatenOK As Boolean
        Get
            Return bName And bIBAN
        End Get
    End Property
    Default Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
        Get
            Dim result As String = ""

            Select Case columnName
                Case "Name"
                    If String.IsNullOrWhiteSpace(Name) Then
                        result = "Eingabe erforderlich"
                        bName = False
                    Else
                        bName = True
                    End If

                Case "IBAN"
                    If String.IsNullOrWhiteSpace(IBAN) Then
                        bIBAN = True
                    Else
                        bIBAN = IBANOK(IBAN)
                        If Not bIBAN Then
                            result = "IBAN ungültig"
                        End If
                    End If

            End Select

            ' Raised on every validation, so bindings to DatenOK re-read the combined flag.
            OnPropertyChanged("DatenOK")
            Return result
        End Get
    End Property

    Private Function IBANOK(ByVal IBAN As String) As Boolean

        Dim temp As String
        Dim stellencode As Long
        temp = Replace(IBAN, " ", "")
        If Len(temp) < 5 Then Return False

        ' The first four characters move to the end, then letters A to Z (either case) become 10
        ' to 35: "AB12345" becomes "345AB12", then "345101112".
        temp = Mid(temp, 5) & Mid(temp, 1, 4)

        For stellencode = 65 To 90
            temp = Replace(temp, Chr(stellencode), stellencode - 64 + 9, 1, -1, vbTextCompare)
        Next
        Return ModuloBig(temp, 97) = 1

    End Function

    Private Function ModuloBig(ByVal ZahlString As String, ByVal Divisor As Long) As Long

        Dim tempZahlString As String = ""
        Dim i As Long
        Dim temp As Long
        Dim xRest As Long
        Dim xErgebnis As Long
        Dim oldi As Long

        i = 1
        oldi = 1
        ' Long division one digit at a time, each step prefixed with the previous remainder. For
        ' "345101112" and 97: 345 leaves 54, 541 leaves 56, 560 leaves 75, and so on to a final
        ' remainder of 41.
        Do While Not i > Len(ZahlString)
            temp = Val(CStr(xRest) & Mid(ZahlString, oldi, i - oldi + 1))
            If temp >= Divisor Then
                xErgebnis = Int(temp / Divisor)
                xRest = temp - xErgebnis * Divisor
                tempZahlString = tempZahlString & xErgebnis
                i = i + 1
                oldi = i
            Else
                If Not tempZahlString = "" Then tempZahlString = tempZahlString & "0"
                i = i + 1
            End If
        Loop
        ' Trailing digits that never reached the divisor are joined to the remainder here: for
        ' "1000", the loop ends with 3 and a pending "0", giving 30.
        If Not oldi > Len(ZahlString) Then xRest = Val(CStr(xRest) & Mid(ZahlString, oldi))
        ModuloBig = xRest
    End Function
    ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
        Get
            Throw New NotSupportedException()
        End Get
    End Property
End Class
