' Holds one soil-test result for a Schlag: the sampling date, measured P, K and Mg contents and
' pH, plus BodenProbeFrabe classes for P, K and Mg. Each nutrient has a separate Ausgabe class for
' output. The type is plain data with no logic or validation.
Namespace GrundDaten
Partial Public Class Schlaege
    Inherits DatenMaster
    Partial Public Class Schlag
        Inherits SchlagSatzMaster
        ''' <summary>
        ''' Pairs with the Double contents: PGehalt/PKlasse/PKlasseAusgabe, and the same for K and
        ''' Mg, with pH having no class.
        ''' </summary>
        Public Class BUWert
            Public Property Datum As Date
            Public Property PGehalt As Double
            Public Property KGehalt As Double
            Public Property MgGehalt As Double
            Public Property phWert As Double

            Public Property PKlasse As Stammdaten.BodenProbeFarben.BodenProbeFrabe
            Public Property KKlasse As Stammdaten.BodenProbeFarben.BodenProbeFrabe
            Public Property MgKlasse As Stammdaten.BodenProbeFarben.BodenProbeFrabe
            Public Property PKlasseAusgabe As Stammdaten.BodenProbeFarben.BodenProbeFrabe
            Public Property KKlasseAusgabe As Stammdaten.BodenProbeFarben.BodenProbeFrabe
            Public Property MgKlasseAusgabe As Stammdaten.BodenProbeFarben.BodenProbeFrabe

        End Class

    End Class
End Class
End Namespace
