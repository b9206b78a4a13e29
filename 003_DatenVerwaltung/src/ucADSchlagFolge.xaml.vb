''' <summary>
''' Interaktionslogik für ucADSchlagFolge.xaml
''' </summary>
Partial Public Class ucADSchlagFolge

End Class
