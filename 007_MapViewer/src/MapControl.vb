' GMap control whose constructor switches the shared GMaps instance to server-and-cache access and
' pans by left-button drag.
Imports System

Public Class MapControl
    Inherits GMap.NET.WindowsPresentation.GMapControl

    Public Sub New()
        MyBase.New()
        GMap.NET.GMaps.Instance.Mode = GMap.NET.AccessMode.ServerAndCache

        DragButton = System.Windows.Input.MouseButton.Left
    End Sub

End Class
