' Chooses the timeline template for each booking entry by the area of its collective booking,
' looking the template up by key in the container's resources.
Imports System.Windows
Imports System.Windows.Controls
Imports Datenmodel.Buchen

''' <summary>
''' TimeLineDisplay Verwaltung uns Styles
''' </summary>
Public Class TimeLineDatenTemplateSelector
    Inherits DataTemplateSelector
    Public Overrides Function SelectTemplate(item As Object, container As DependencyObject) As DataTemplate
        Dim Element = TryCast(container, FrameworkElement)
        Dim t = TryCast(item, BuchungsZuordnung)
        If t IsNot Nothing Then
            ' Unknown, comment and UndefiniertAD areas get the empty template, and consulting gets
            ' its own. All other areas use the standard one, and items that are not bookings fall
            ' back to the base selector.
            Select Case t.Sammelbuchung.Bereich
                Case BuchungsBereich.Unbekannt, BuchungsBereich.Kommentar, BuchungsBereich.UndefiniertAD
                    Return TryCast(Element.FindResource("LeerTemplate"), DataTemplate)
                Case BuchungsBereich.Beratung
                    Return TryCast(Element.FindResource("BeratungTemplate"), DataTemplate)
                Case Else
                    Return TryCast(Element.FindResource("StandardTemplate"), DataTemplate)
            End Select
        End If
        Return MyBase.SelectTemplate(item, container)
    End Function
End Class
