' Adds the link-list flag, which ReadNode sets on an AFE element, and the count of tasks read,
' which AddTSK keeps.
Namespace ISOXML.Lesen
    Partial Public Class TaskDataAnalyse
        Inherits ViewModelMaster

        Private HatLinkList As Boolean
        Public Property TSKcomplet As Integer

    End Class
End Namespace
