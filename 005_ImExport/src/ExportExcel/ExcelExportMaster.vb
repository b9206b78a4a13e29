' A base view model that exposes a Progress event carrying the current count, total count and a
' name, which members of this assembly raise through OnProgress.
Imports Datenmodel
Imports ImExport.Base_Styles


Namespace ExportExcel
    Public Class ExcelExportMaster
        Inherits ViewModelMaster
       
        Public Event Progress(ByVal Akutell As Integer, ByVal Gesamt As Integer, ByVal Name As String)
        Protected Friend Sub OnProgress(Akutell As Integer, Gesamt As Integer, Name As String)
            RaiseEvent Progress(Akutell, Gesamt, Name)
        End Sub
        
    End Class

End Namespace
