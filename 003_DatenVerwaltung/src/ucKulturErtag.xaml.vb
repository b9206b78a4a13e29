Imports System.Windows.Controls

''' <summary>
''' Interaktionslogik für ucKulturErtag.xaml
''' </summary>
Public Class ucKulturErtag
    Inherits UserControl

    ''' <summary>
    ''' The constructor only loads the XAML; this control keeps no state of its own.
    ''' </summary>
    Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

End Class
