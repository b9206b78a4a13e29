''' <summary>
''' Edit modes 0 to 3. Neu, Ändern, Update and Löschen are aliases that share those values.
''' </summary>
Public Enum EditModi
    Neuanlage
    PWDwechsel
    Edit
    Delete
    Neu = Neuanlage
    Ändern = Edit
    Update = Edit
    Löschen = Delete
End Enum
