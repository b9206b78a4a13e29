''' <summary>
''' Interaktionslogik für ucNmin.xaml
''' </summary>
Partial Public Class ucNmin
    Inherits System.Windows.Controls.UserControl

End Class
