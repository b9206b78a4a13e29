' HTTP outcome states 0 to 2. Ready and Err are aliases for ok and fehler.
Namespace Stuff
Public Enum HttpStatus
    ok
    keinInternet
    fehler
    Ready = ok
    Err = fehler
End Enum
End Namespace
