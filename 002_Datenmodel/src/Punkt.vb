''' <summary>
''' Struktur, um einen Punkt im 2D-Raum mit Double-Koordinaten zu repräsentieren.
''' </summary>
Public Structure Punkt
    Public Property X As Double
    Public Property Y As Double

    ''' <summary>
    ''' Expects "x,y": trims the text, splits it on commas and converts the first two parts with
    ''' Stuff.Stuff.StringToDouble, so " 1.5,2 " gives parts "1.5" and "2". Further parts are
    ''' ignored, and text without a comma makes t(1) throw IndexOutOfRangeException.
    ''' </summary>
    Public Sub New(pos As String)
        Dim t() = pos.Trim().Split(",")
        X = Stuff.Stuff.StringToDouble(t(0))
        Y = Stuff.Stuff.StringToDouble(t(1))
    End Sub

    Public Sub New(X As Double, Y As Double)
        Me.X = X
        Me.Y = Y
    End Sub

    Public Overrides Function ToString() As String
        Return String.Format("X {0} - Y {1}", X, Y)
    End Function

    ''' <summary>
    ''' Compares both coordinates exactly, with no tolerance.
    ''' </summary>
    Public Overloads Shared Operator =(left As Punkt, right As Punkt) As Boolean
        Return left.X = right.X AndAlso left.Y = right.Y
    End Operator

    Public Overloads Shared Operator <>(left As Punkt, right As Punkt) As Boolean
        Return Not left = right
    End Operator

    ''' <summary>
    ''' Adds the two points coordinate by coordinate, so (1,2) + (3,4) gives (4,6).
    ''' </summary>
    Public Overloads Shared Operator +(left As Punkt, right As Punkt) As Punkt
        Dim p As New Punkt(left.X + right.X, left.Y + right.Y)
        Return p
    End Operator
End Structure
