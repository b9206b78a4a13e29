''' <summary>
''' A dictionary whose indexer returns Nothing, the default of TValue (for example 0 for Integer),
''' for a missing key instead of throwing. Setting a key adds it or replaces its value.
''' </summary>
Public Class Dictionary(Of TKey, TValue)
    Inherits System.Collections.Generic.Dictionary(Of TKey, TValue)

    Default Public Overloads Property Item(key As TKey) As TValue
        Get
            If Not MyBase.ContainsKey(key) Then Return Nothing
            Return MyBase.Item(key)
        End Get
        Set(value As TValue)
            MyBase.Item(key) = value
        End Set

    End Property
End Class
