' User control showing two codes of a KulturenVW, each with a button that clears it by setting the
' view-model property to Nothing.
Imports System.Windows
Imports System.Windows.Controls
Imports DatenVerwaltung.Kultur

''' <summary>
''' Interaktionslogik für ucKulturCode.xaml
''' </summary>
Public Class ucKulturCode

    Public Sub New()
        InitializeComponent()
    End Sub
    Private Sub btDüCode_Click(sender As Object, e As RoutedEventArgs) Handles btDüCode.Click
        Dim cKultur = TryCast(Me.DataContext, KulturenVW)
        ' Only BWCode is cleared here, and BWCodeNSV stays as it is.
        cKultur.BWCode = Nothing
    End Sub

    Private Sub btNSVCode_Click(sender As Object, e As RoutedEventArgs) Handles btNSVCode.Click
        Dim cKultur = TryCast(Me.DataContext, KulturenVW)
        ' Clears only BWCodeNSV, which mirrors the button above.
        cKultur.BWCodeNSV = Nothing

    End Sub

    Private Sub ucKulturCode_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        Dim cKultur = Me.DataContext
    End Sub

End Class
