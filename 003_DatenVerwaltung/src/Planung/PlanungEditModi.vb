' Chooses whether a planning edit deletes one, deletes all or edits all.
Namespace Planung
    Public Enum PlanungEditModi As Integer
        DeleteOne = 0
        DeleteAll = 1
        EditAll = 2
    End Enum
End Namespace
