' Plain data record for one map: identifiers, shape text, total and average amounts, a unit code,
' contour points, an optional date and an XML document. The two unit-label properties are computed
' from PrescriptionUnit rather than stored.
Imports System.Windows.Media

Namespace FarmBlick
Public Class AppKarte

    Public Property Name As String

    Public Property fID As String
    Public Property UID As String
    Public Property ProFluraID As String

    Public Property ShapeData As String

    Public Property Gesamtmenge As Double
    Public Property Durschnittsmenge As Double

    Public Property PrescriptionTyp As Integer
    Public Property PrescriptionUnit As Integer
    ''' <summary>
    ''' Rate unit label chosen from PrescriptionUnit; for example code 1 gives "l/ha", and any code
    ''' outside 0 to 4, such as 7, falls to "t/ha".
    ''' </summary>
    Public Property EH As String
        Get
            Select Case PrescriptionUnit
                Case 0
                    Return "kg/ha"
                Case 1
                    Return "l/ha"
                Case 2
                    Return "Kö/m²"
                Case 3
                    Return "m³/ha"
                Case 4
                    Return "cm"
                Case Else
                    Return "t/ha"
            End Select
        End Get
        Set(value As String)

        End Set
    End Property
    ''' <summary>
    ''' Total-amount unit, paired code for code with EH; code 4 returns "cm" in both.
    ''' </summary>
    Public Property EHges As String
        Get
            Select Case PrescriptionUnit
                Case 0
                    Return "kg"
                Case 1
                    Return "l"
                Case 2
                    Return "Kö"
                Case 3
                    Return "m³"
                Case 4
                    Return "cm"
                Case Else
                    Return "t"
            End Select
        End Get
        Set(value As String)

        End Set
    End Property
    Public Property Intensität As Integer

    ''' <summary>
    ''' Starts as an empty collection, so points can be added without a null check.
    ''' </summary>
    Public Property Kontur As PointCollection = New PointCollection

    Public Property Datum As Date?
    Public Property ISOXML As Xml.XmlDocument
End Class
End Namespace
