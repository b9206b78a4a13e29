' Ways to allocate time in automatic documentation, from Undefiniert (0) to Hand (5).
Namespace Buchen
Public Enum ZeitZuteilungAutodokumentation
    Undefiniert = 0
    GesamtzeitAnteilig = 1
    GesamtzeitGleichteilig = 2
    ZeitAufSchlag = 3
    GesamtzeitGleichgezogen = 4
    Hand = 5
End Enum
End Namespace
