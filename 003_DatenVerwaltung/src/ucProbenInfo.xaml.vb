Imports ProFluraPrint

''' <summary>
''' Interaktionslogik für ucProbenInfo.xaml
''' </summary>
Partial Public Class ucProbenInfo


    ''' <summary>
    ''' The constructor only loads the XAML, and the class adds no logic of its own.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

End Class
