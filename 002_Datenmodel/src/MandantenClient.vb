''' <summary>
''' Mandantendaten für den Multibetrieb
''' </summary>
Public Class MandantenClient
    Inherits SharedTypeMaster
    ''' <summary>
    ''' Id is nullable, so it can be Nothing; check HasValue before reading Value.
    ''' </summary>
    Property Id As Nullable(Of Guid)
    Property Anrede As String
    Property Name As String
    Property Vorname As String
    Property Firma As String
    Property Strasse As String
    Property PLZ As String
    Property Ort As String
    Property Telefon As String
    Property Mobil As String
    Property Email As String
    ''' <summary>
    ''' Geloescht, Bestaetigt and Angenommen are plain Booleans and start as False on a new
    ''' instance.
    ''' </summary>
    Property Geloescht As Boolean
    Property Bestaetigt As Boolean
    Property BetriebsId As Integer
    Property MandatenId As Integer
    Property Angenommen As Boolean
End Class
