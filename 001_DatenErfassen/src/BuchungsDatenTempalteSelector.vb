' Picks the WPF data template for a BuchungsZuordnung row by the Bereich of its Sammelbuchung.
' Each listed booking area maps to its own resource key, and every other area maps to
' NormalTemplate. The template is found with FindResource on the container, so each key must exist
' in the resources reachable from that element. Items that are not a BuchungsZuordnung get no
' template.
Imports System.Windows
Imports System.Windows.Controls
Imports Datenmodel
Imports Datenmodel.Buchen

Public Class BuchungsDatenTempalteSelector
    Inherits DataTemplateSelector
    Public Overrides Function SelectTemplate(item As Object, container As DependencyObject) As DataTemplate
        Dim element As FrameworkElement = TryCast(container, FrameworkElement)
        Dim BM As BuchungsZuordnung = TryCast(item, BuchungsZuordnung)

        If BM IsNot Nothing Then
            Dim CName As String = String.Empty
            ' Bereich is read from the assignment's collective booking, so all assignments of one
            ' Sammelbuchung share the same template.
            Select Case BM.Sammelbuchung.Bereich
                Case BuchungsBereich.Mechanisch
                    CName = "MMTemplate"
                Case BuchungsBereich.Ernte
                    CName = "ERTemplate"
                Case BuchungsBereich.Pflanzenschutz
                    CName = "PSTemplate"
                Case BuchungsBereich.NminWert
                    CName = "NminTemplate"

                Case BuchungsBereich.Wirtschaftsdünger
                    CName = "WDTemplate"
                Case BuchungsBereich.Weide
                    CName = "WeideTemplate"
                Case BuchungsBereich.Kontrolle
                    CName = "KOTemplate"
                Case BuchungsBereich.Beratung
                    CName = "BeratTemplate"
                Case BuchungsBereich.SonstigeKosten
                    CName = "SonstigeTemplate"
                Case BuchungsBereich.UndefiniertAD
                    CName = "ADleerTemplate"
                Case BuchungsBereich.ArtenReichtum
                    CName = "AGLTemplate"
                ' Example: a Bereich value not listed above falls back to NormalTemplate instead
                ' of leaving the key empty.
                Case Else
                    CName = "NormalTemplate"
            End Select
            Return TryCast(element.FindResource(CName), DataTemplate)
        Else
            Return Nothing
        End If


    End Function
End Class
