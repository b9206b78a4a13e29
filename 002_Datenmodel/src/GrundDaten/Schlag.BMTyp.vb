' Defines the four kinds of organic fertiliser that DetailDaten entries distinguish within
' Organische3JahresDuengerWerte.
Namespace GrundDaten
Partial Public Class Schlaege
    Inherits DatenMaster
    Partial Public Class Schlag
        Inherits SchlagSatzMaster
        Partial Public Class Organische3JahresDuengerWerte

            Partial Public Class DetailDaten
                ''' <summary>
                ''' Members take the implicit values 0 to 3 in declaration order, so reordering
                ''' changes any stored numeric value.
                ''' </summary>
                Public Enum BMTyp
                    GülleMist
                    Kompost
                    WeideDung
                    OrganischerHD
                End Enum

            End Class
        End Class
    End Class
End Class
End Namespace
