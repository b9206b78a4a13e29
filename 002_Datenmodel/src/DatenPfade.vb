''' <summary>
''' Choices of data source, from AccessLokal (0) to AltesAccess (3) in the declared order.
''' </summary>
Public Enum DatenPfade
    AccessLokal = 0
    ProFluraServer
    MySQLprivate
    AltesAccess
End Enum
