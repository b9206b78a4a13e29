' Adds to TaskDataAnalyse a string-keyed lookup of DVCinfo entries that the whole assembly can
' reach.
Imports Datenmodel
Imports Datenmodel.GrundDaten.Maschinen

Namespace ISOXML.Lesen
    Partial Public Class TaskDataAnalyse
        Inherits ViewModelMaster

        Friend ReadOnly DET2DVC As New Dictionary(Of String, DVCinfo)

    End Class
End Namespace
