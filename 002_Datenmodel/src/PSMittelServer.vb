' Holds a crop-protection agent record and derives a text label and a display brush from its
' registration number and expiry date. Numbers longer than nine characters count as parallel
' imports. Labels and colours depend on whether Zulassungsende is past. A date equal to Now counts
' as expired for imports but as current for other agents.
Imports System.Windows.Media

Public Class PSMittelServer
    Inherits SharedTypeMaster

    Public Property Name As String
    Public Property Id As Guid
    Public Property PSNummer As String
    Public Property PSMEndeStatus As Integer?

    Public Property Wirkbereichswert As Integer

    Public Property Zulassungsende As Date
    Public Property Land As String
    Public Property Hersteller As String


    Public Property ReferenzMittel As PSMittelServer
    ''' <summary>
    ''' Values passed to the setter are discarded; the label is always derived from PSNummer and
    ''' Zulassungsende.
    ''' </summary>
    Public Property MittelArt As String
        Get
            If PSNummer.Length > 9 Then
                'Parallelimportmittel
                Return If(Zulassungsende > Now, "Parallelimport zu", "abgel. Parallelimport zu")
            Else
                Return If(Zulassungsende < Now, "abgelaufenes Mittel", "reguläres Mittel")
            End If
        End Get
        Set(value As String)

        End Set
    End Property

    Public ReadOnly Property Farbe
        Get
            If PSNummer.Length > 9 Then
                'Parallelimportmittel
                Return If(Zulassungsende > Now, New SolidColorBrush(Colors.LightSkyBlue), New SolidColorBrush(Colors.LightSalmon))
            Else
                If Zulassungsende < Now Then
                    Return New SolidColorBrush(Colors.LightSalmon)
                Else
                    ' Current regular agents whose number ends in "-00" are shown dark green;
                    ' other current regular agents are shown light green.
                    Return If(PSNummer.EndsWith("-00"), New SolidColorBrush(Colors.Green), New SolidColorBrush(Colors.LightGreen))
                End If
            End If


        End Get
    End Property

    Public Sub New()

    End Sub
End Class
