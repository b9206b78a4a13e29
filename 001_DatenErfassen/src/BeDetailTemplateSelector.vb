' Chooses the WPF data template for a booking-detail item. MdDetail items, and PsDetail items
' whose Mittel is a granular PsMittel, get NormalDetTemplate. Other PsDetail items get
' BeizDetTemplate. The template is looked up as a resource from the container element.
Imports System.Windows
Imports System.Windows.Controls
Imports Datenmodel
Imports Datenmodel.Buchen

Public Class BeDetailTemplateSelector
    Inherits DataTemplateSelector

    Public Overrides Function SelectTemplate(item As Object, container As DependencyObject) As DataTemplate
        Dim element As FrameworkElement = TryCast(container, FrameworkElement)
        Dim BD As BuchungsDetailElementMaster = TryCast(item, BuchungsDetailElementMaster)

        If BD IsNot Nothing Then

            Dim CName As String = String.Empty
            If TypeOf (item) Is MdDetail Then
                CName = "NormalDetTemplate"
            ElseIf TypeOf (item) Is PsDetail Then
                ' A PsDetail whose Mittel is not a PsMittel leaves PSM as Nothing, so it is
                ' treated like a non-granular one and gets the Beiz template.
                Dim PSM As Betriebsmittel.PsMittel = TryCast(BD.Mittel, Betriebsmittel.PsMittel)
                If PSM IsNot Nothing AndAlso PSM.Granulat = True Then
                    CName = "NormalDetTemplate"
                Else
                    CName = "BeizDetTemplate"
                End If
            End If
            Return TryCast(element.FindResource(CName), DataTemplate)
        End If
        Return Nothing
    End Function
End Class
