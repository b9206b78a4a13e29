' Base for fixed lookup tables keyed by integer id. Subclass constructors fill MapObject through
' Add, and callers then read back names, the whole element list or single elements. An unknown id
' yields an empty name or Nothing instead of an exception.
Namespace Stammdaten
Public Class StammdatenMaster
    Public Property MapObject As New Dictionary(Of Integer, StammdatenElement)
    ''' <summary>
    ''' As the default property, it lets an instance be indexed directly by id to get a name.
    ''' </summary>
    Default ReadOnly Property GetName(id As Integer) As String
        Get
            If MapObject.ContainsKey(id) Then
                Return MapObject(id).Name
            Else
                Return ""
            End If
        End Get
    End Property
    ReadOnly Property GetList() As List(Of StammdatenElement)
        Get
            ' ToList builds a new list, so adding or removing items in it leaves MapObject
            ' unchanged.
            Return MapObject.Values.ToList
        End Get
    End Property

    Function GetElement(ByVal id As Integer) As StammdatenElement
        If MapObject.ContainsKey(id) Then
            Return MapObject(id)
        Else
            Return Nothing
        End If
    End Function

    Class StammdatenElement
        Public Property Id As Integer
        Public Property Name As String
        ''' <summary>
        ''' Keeps Object's reference equality, while the = operator compares ids.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            Return MyBase.Equals(obj)
        End Function
        Shared Operator <>(y As StammdatenElement, x As StammdatenElement) As Boolean
            Return Not y = x
        End Operator
        ''' <summary>
        ''' Compares by Id alone, so two elements with the same id but different names count as
        ''' equal. Two Nothing values are equal, and a single Nothing is not.
        ''' </summary>
        Shared Operator =(y As StammdatenElement, x As StammdatenElement) As Boolean
            If x Is Nothing = True AndAlso y Is Nothing = True Then
                Return True
            ElseIf x Is Nothing = True OrElse y Is Nothing = True Then
                Return False
            Else
                Return y.Id = x.Id
            End If
        End Operator
        Public Overrides Function ToString() As String
            Return Name
        End Function

        Public Sub New(id As Integer, name As String)
            Me.Id = id
            Me.Name = name
        End Sub
        Public Sub New()

        End Sub
    End Class

    ''' <summary>
    ''' Overridable, so subclasses can change what gets stored. A duplicate id makes Dictionary.Add
    ''' throw an ArgumentException.
    ''' </summary>
    Friend Overridable Sub Add(id As Integer, name As String)
        MapObject.Add(id, New StammdatenElement(id, name))
    End Sub
End Class
End Namespace
