Partial Public Class ViewModelMaster
    ''' <summary>
    ''' Farm number handed to Daten.Instance when the model is first read; 0 is the loaded farm.
    ''' </summary>
    Public Property Mandanten As Integer
End Class
