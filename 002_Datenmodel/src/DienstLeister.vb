''' <summary>
''' Holds one provider's name, phone, mail, fax and address fields, a PSQualifikation flag, a GeoPos
''' string and a BetriebId, tagged with a VorschlagsTypen value, without logic of its own.
''' </summary>
Public Class DienstLeister
    Inherits SharedTypeMaster

    Public Property VorschlagTyp As VorschlagsTypen
    Public Property Nachname As String
    Public Property Vorname As String
    Public Property Mobilfon As String
    Public Property Telefon As String
    Public Property EMail As String
    Public Property Fax As String
    Public Property PLZ As String
    Public Property Ort As String
    Public Property Strasse As String
    Public Property Teilort As String
    Public Property PSQualifikation As Boolean
    Public Property GeoPos As String
    Public Property BetriebId As Integer
End Class
