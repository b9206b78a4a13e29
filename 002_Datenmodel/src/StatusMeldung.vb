''' <summary>
''' Carries a message text, the date and time it expires, and an integer status, with no logic of
''' its own.
''' </summary>
Public Class StatusMeldung
    Property Meldung As String
    Property AblaufZeitpunkt As Date
    Property Status As Integer
End Class
