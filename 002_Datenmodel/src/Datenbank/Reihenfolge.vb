' A two-step order flag: zuerst is 0 and danach is 1.
Namespace Datenbank
Public Enum Reihenfolge
    zuerst = 0
    danach = 1
End Enum
End Namespace
