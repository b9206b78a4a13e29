' A data holder for one order record, with text fields for crop, delivery and harvest and links to
' Datenbank, QS and Untersuchungsspektrum objects.
Namespace Valnonia.Auftrag
Public Class Rueckstand
    Public Property Kultur As String
    Public Property Unterkultur As String
    Public Property Anlieferung As String
    Public Property Erntestatus As String
    Public Property Erntebeginn As String
    Public Property ErnteEnde As String
    Public Property Bio As String = "Nein"
    Public Property Sorte As String
    ''' <summary>
    ''' Typed Object, so it accepts any value, though it starts as a string.
    ''' </summary>
    Public Property Herkunftsland As Object = "Deutschland"
    Public Property Datenbank As Datenbank
    Public Property QS As QS
    Public Property Untersuchungsspektrum As Untersuchungsspektrum
End Class
End Namespace
