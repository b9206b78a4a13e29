''' <summary>
''' Code-behind is empty; the view is defined by its XAML alone.
''' </summary>
Public Class ucKulturGruppeLagerung

End Class
