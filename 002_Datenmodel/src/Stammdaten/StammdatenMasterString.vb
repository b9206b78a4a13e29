' Keeps string-keyed reference entries in a Dictionary and hands them out by id, either as a name,
' as an element or as a list. Subclasses fill it in their constructors, often through their own
' Add overloads that store derived element types.
Namespace Stammdaten
Public Class StammdatenMasterString
	Public Class StammdatenElementString
        Public Overrides Function Equals(obj As Object) As Boolean
            Return MyBase.Equals(obj)
        End Function
		Public Shared Operator <>(ByVal y As StammdatenElementString, ByVal x As StammdatenElementString) As Boolean
			Return Not (y = x)
		End Operator
        ''' <summary>
        ''' Compares by Id only: two Nothing values are equal, and a single Nothing is not equal to
        ''' anything else. Distinct instances with the same Id count as equal here, even though
        ''' Equals compares references through MyBase.
        ''' </summary>
        Public Shared Operator =(ByVal y As StammdatenElementString, ByVal x As StammdatenElementString) As Boolean
            If (x Is Nothing) AndAlso (y Is Nothing) Then
                Return True
            ElseIf (x Is Nothing) OrElse (y Is Nothing) Then
                Return False
            Else
                Return y.Id = x.Id
            End If
        End Operator

        Public Property Id As String
        Public Property Name As String
		Public Sub New(ByVal id As String, ByVal name As String)
			Me.Id = id
			Me.Name = name
        End Sub
        Public Overrides Function ToString() As String
            Return Name
        End Function
		Public Sub New()

		End Sub
	End Class
	Public Property MapObject As New Dictionary(Of String, StammdatenElementString)
	''' <summary>
	''' Returns an empty string instead of failing when the id is unknown.
	''' </summary>
	Default Public ReadOnly Property GetName(ByVal id As String) As String
		Get
			If MapObject.ContainsKey(id) Then
				Return MapObject(id).Name
			End If
			Return ""
		End Get
	End Property
    ''' <summary>
    ''' Builds a new List on each call, so changing the list does not touch MapObject, but the
    ''' elements themselves are shared.
    ''' </summary>
    Public ReadOnly Property GetList As List(Of StammdatenElementString)
        Get
            Return MapObject.Values.ToList
        End Get
    End Property
    ''' <summary>
    ''' Returns Nothing for an unknown id.
    ''' </summary>
    Public Function GetElement(ByVal id As String) As StammdatenElementString
		If MapObject.ContainsKey(id) Then
			Return MapObject(id)
		End If
		Return Nothing
	End Function
	Friend Overridable Sub Add(ByVal id As String, ByVal name As String)
		MapObject.Add(id, New StammdatenElementString(id, name))
	End Sub
End Class
End Namespace
