' Stand-in for TabletToolBox.LeerTemplateSelector of the outside assembly TabletToolBox, written
' from its caller 001_DatenErfassen/src/ucAutoDoku.xaml (two templates, small and large).
Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Chooses TemplateKlein for an empty item (Nothing or an empty text) and TemplateGroß for any
''' other item.
''' </summary>
Public Class LeerTemplateSelector
    Inherits DataTemplateSelector

    Public Property TemplateKlein As DataTemplate
    Public Property TemplateGroß As DataTemplate

    Public Overrides Function SelectTemplate(item As Object, container As DependencyObject) As DataTemplate
        If item Is Nothing OrElse String.IsNullOrEmpty(item.ToString) Then Return TemplateKlein
        Return TemplateGroß
    End Function
End Class
