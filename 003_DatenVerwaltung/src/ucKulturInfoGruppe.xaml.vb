Imports System.Windows.Controls

''' <summary>
''' Interaktionslogik für ucKulturInfoGruppe.xaml
''' </summary>
Public Class ucKulturInfoGruppe
    ''' <summary>
    ''' InitializeComponent builds the XAML elements and must run before they are used.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub
End Class
