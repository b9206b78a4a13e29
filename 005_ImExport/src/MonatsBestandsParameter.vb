''' <summary>
''' Plain public fields, unlike the classes based on ViewModelMaster.
''' </summary>
Public Class MonatsBestandsParameter

    Public Jahr As Integer

    Public Enum MittelTypen
        PSMittel
        Mineraldünger
        Saatgut
        Zwischenfruch
        ' Names the menus use for the same kinds.
        Pflanzenschutzmittel = PSMittel
        PflanzSchutz = PSMittel
        Masterdünger = Mineraldünger
        MineralDueng = Mineraldünger
    End Enum

    Public MittelTyp As MittelTypen
End Class
