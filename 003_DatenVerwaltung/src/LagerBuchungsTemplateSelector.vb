' Picks the WPF DataTemplate for a stock action item by mapping its AktionsTyp to a resource key
' and looking that key up from the container element. Items that are not a LagerAktionMaster get
' Nothing, which leaves WPF to its default presentation.
Imports Datenmodel.Lagerung
Public Class LagerBuchungsTemplateSelector
  Inherits System.Windows.Controls.DataTemplateSelector
  Public Overrides Function SelectTemplate(item As Object, container As System.Windows.DependencyObject) As System.Windows.DataTemplate
    Dim element As System.Windows.FrameworkElement = TryCast(container, System.Windows.FrameworkElement)
    Dim Aktion As LagerAktionMaster = TryCast(item, LagerAktionMaster)
    If Aktion IsNot Nothing Then
      Dim treplate As String = String.Empty
      Select Case Aktion.AktionsTyp
        ' Einlagerung and Einlagern share one template.
        Case LagerAktionsTyp.Einlagerung, LagerAktionsTyp.Einlagern
          treplate = "EinTemplate"
        Case LagerAktionsTyp.Auslagerung
          treplate = "AusTemplate"
        Case LagerAktionsTyp.Behandlung
          treplate = "BeHaTemplate"
        Case LagerAktionsTyp.Kontrolle
          treplate = "KoTemplate"
        Case LagerAktionsTyp.Luft
          treplate = "LuftTemplate"
        Case LagerAktionsTyp.Reinigung
          treplate = "ReinTemplate"
        Case LagerAktionsTyp.Vorfall
          treplate = "VorTemplate"
        Case LagerAktionsTyp.Schädling
          treplate = "Schaedlinge"
        Case LagerAktionsTyp.Umlagerung
          treplate = "UmTemplate"
      End Select
      ' FindResource searches the element tree and then application resources, and throws if the
      ' key is not found; TryCast yields Nothing when the resource is not a DataTemplate.
      Return TryCast(element.FindResource(treplate), System.Windows.DataTemplate)
    Else

    End If
    Return Nothing
  End Function
End Class
