''' <summary>
''' Kinds of input material with explicit codes, from Undefiniert (0) to Zwischenfrucht (6).
''' </summary>
Public Enum MittelTypen
    Undefiniert = 0
    Saatgut = 1
    Pflanzenschutzmittel = 2
    Mineralduenger = 3
    Wirtschaftsduenger = 4
    Wasser = 5
    Zwischenfrucht = 6
End Enum
