' Picks a WPF data template for each list item by resource key, so that separator sequences and
' ordinary sequences are shown differently.
Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Zur Rückumwandlung von  ... in/ aus den Trennern
''' </summary>
Public Class SpurTrennenTemplateSelector
    Inherits DataTemplateSelector

    Public Overrides Function SelectTemplate(item As Object, container As DependencyObject) As DataTemplate
        Dim element As FrameworkElement = TryCast(container, FrameworkElement)
        Dim Trenner As SequensDetail = TryCast(item, SequensDetail)
        If Trenner IsNot Nothing Then
            ' Trenner sequences get "TrennerTemplate" and every other kind gets "NormalTemplate";
            ' FindResource looks the key up through the container's resource tree.
            Dim Template = If(Trenner.SequenArt = SequenzArten.Trenner, "TrennerTemplate", "NormalTemplate")
            Return TryCast(element.FindResource(Template), DataTemplate)
        Else
            Return Nothing
        End If
    End Function
End Class
