''' <summary>
''' Enum der Filterung welhce Jahre Seite 2 gibt an ob Buchungen in Schlagdetail oder im ganzen Betieb angezeigt werden
''' </summary>
Public Enum BuchungsAnzeige

    ''' <summary>
    ''' Klassik, the default value 0, is the layout used when nothing is set.
    ''' </summary>
    Klassik
    Kalender
    Zeitlinie

End Enum

    Public Enum DatenAnsichtModi

        SchlagListe
        Tagebuch
        ZeitLinie
        ZeitAchse

    End Enum

    ''' <summary>
    ''' Skizzen is the default value 0.
    ''' </summary>
    Public Enum ZeichenModus
        Skizzen
        Punkt

    End Enum
