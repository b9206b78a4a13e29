' Pairs a key with a display name and derives a numeric ID from the key's digits when no ID is
' set.
Namespace ISOXML.Klassen
Public Class NameDaten
    Public Property Key As String
    Public Property Name As String

    Public ReadOnly Property KeyName As String
        Get
            Return Name & " (" & Key & ")"
        End Get
    End Property
    Private _ID As Integer
    Public Property ID As Integer
        Get
            ' Zero means unset, so the key's digits are joined and cached, e.g. Key "K12a3" gives
            ' 123; a key without digits leaves the ID at 0.
            If _ID = 0 AndAlso Not String.IsNullOrWhiteSpace(Key) Then
                Dim strID As New System.Text.StringBuilder
                For Each c As Char In Key
                    If IsNumeric(c) Then
                        strID.Append(c)
                    End If
                Next
                If strID.Length > 0 Then _ID = CInt(strID.ToString)
            End If
            Return _ID
        End Get
        Set(value As Integer)
            _ID = value
        End Set
    End Property
    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
End Namespace
