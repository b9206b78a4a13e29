' Groups nine independent boolean flags as auto-properties; each starts False, and the class adds
' no logic between them.
Namespace ISOXML.Klassen
Public Class GPSinfo
        Public Property A As Boolean
        Public Property B As Boolean
        Public Property C As Boolean
        Public Property D As Boolean
        Public Property E As Boolean
        Public Property F As Boolean
        Public Property G As Boolean
        Public Property H As Boolean
        Public Property I As Boolean
    End Class
End Namespace
