Imports System.Windows.Controls

''' <summary>
''' Interaktionslogik für ucKulturInfo.xaml
''' </summary>
Public Class ucKulturInfo
    ''' <summary>
    ''' InitializeComponent builds the XAML elements and must run before they are used.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub
End Class
