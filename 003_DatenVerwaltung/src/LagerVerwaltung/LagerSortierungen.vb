' Two storage sort keys; a custom TypeConverter handles their value conversion.
Imports System.ComponentModel
Imports ASSWControls

Namespace LagerVerwaltung
    <TypeConverter(GetType(EnumDescriptionTypeConverter))>
    Public Enum LagerSortierungen As Integer
        Name = 0
        Lagergut = 1
    End Enum
End Namespace
