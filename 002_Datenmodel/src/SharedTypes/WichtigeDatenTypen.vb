' Defines WDünger, a flat record with a DungTyp, a name, composition and Menge values, Gülle and
' Jauche flags, loss and effect factors and FremdWasser. It has no behaviour of its own.
Imports System.Data.Common
Imports System.Linq.Expressions

Namespace SharedTypes
Public Class WDünger
    Public Property Typ As DungTyp
    Public Property Name As String
    Public Property TS As Double
    Public Property Naus As Double
    Public Property P As Double
    Public Property K As Double
    Public Property Mg As Double
    Public Property S As Double
    Public Property Menge As Double
    Public Property EnthältGülle As Boolean
    Public Property EnthältJauche As Boolean
    Public Property LagerVerlust As Double
    Public Property AusVerlust As Double
    Public Property NwirkAcker As Double
    Public Property NwirkGrün As Double
    Public Property NPflanzlich As Double
    Public Property FremdWasser As Integer
    ''' <summary>
    ''' With no explicit numbers, the members take implicit values in declaration order: Flüssig 0,
    ''' Festmist 1, Weideanfall 2.
    ''' </summary>
    Public Enum DungTyp
        Flüssig
        Festmist
        Weideanfall
    End Enum

End Class
End Namespace
