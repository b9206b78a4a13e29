' Declares this class part without any members or event handlers.
Imports Datenmodel

Public Class ucSchlagInfo

End Class
