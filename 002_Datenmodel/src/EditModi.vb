''' <summary>
''' Neuanlage = 0 is the value of an unset EditModi field.
''' </summary>
Public Enum EditModi
    Neuanlage
    PWDwechsel
    Edit
    Delete
End Enum
