''' <summary>
''' Interaktionslogik für ucMDünger.xaml
''' </summary>
Partial Public Class ucMDünger
End Class
