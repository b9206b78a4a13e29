' Database kinds, starting at Access = 1. Server is an alias for Mysql, so both are 2.
Namespace Datenbank
Public Enum DatenbankArt
    Access = 1
    Mysql
    MysqlPrivat
    AccessAlt
    MysqlGlobal
    Server = Mysql
End Enum
End Namespace
