' Kinds of content for the AgriRouter link. Protobuf is 7 and comes after Unbekannt and
' Nichtunterstützt.
Namespace AgriRouter
Public Enum Capabilities
    Bilder
    PDFdocument
    Taskdata
    Shape
    Video
    Unbekannt
    Nichtunterstützt
    Protobuf
End Enum
End Namespace
