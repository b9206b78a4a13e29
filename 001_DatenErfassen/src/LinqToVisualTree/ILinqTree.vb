' Generic contract for a tree node that enumerates its child nodes.
Imports System.Collections.Generic
Imports System.Windows

Namespace LinqToVisualTree

    Public Interface ILinqTree(Of T)
        Function Children() As IEnumerable(Of T)

    End Interface

End Namespace
