Namespace Datenbank
''' <summary>
''' Values follow declaration order, from Privat = 0 up to 2.
''' </summary>
Public Enum Datenbankserver
    Privat
    Fritz
    AWS 'Amazon Web Services 

End Enum
End Namespace
