Imports Datenmodel

''' <summary>
''' Ein spezialisiertes System.Collections.Generic.Dictionary(Of TKey, TValue)
''' </summary>
Public Class Dictionary(Of TKey, TValue)
    Inherits Datenmodel.Dictionary(Of TKey, TValue)
    ''' <summary>
    ''' The class adds no members of its own to Datenmodel.Dictionary.
    ''' </summary>
    Public Sub New()

    End Sub


End Class
