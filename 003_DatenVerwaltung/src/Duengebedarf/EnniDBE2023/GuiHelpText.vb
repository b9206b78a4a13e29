Namespace Duengebedarf.EnniDBE2023
    ''' <summary>
    ''' Attribut zum erstellen von Hilfstexten die in der Gui angezeigt werden sollen, dies funktioniert nur bei kleine Anzahl und sollte nicht bei Vermehrung verwedet werden  
    ''' </summary>
    ''' <remarks></remarks>
    Public Class GuiHelpText
        Inherits Attribute
        ''' <summary>
        ''' der Hilfstext
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = value
            End Set
        End Property
        ''' <summary>
        ''' Backing field for Text. It stays Nothing unless Text is given as a named argument.
        ''' </summary>
        Dim _text As String
        ''' <summary>
        ''' soll das Feld angezeigt werden
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Visible() As Boolean
            Get
                Return _Visible
            End Get
            Set(ByVal value As Boolean)
                _Visible = value
            End Set
        End Property
        ''' <summary>
        ''' Backing field for Visible. It defaults to False, so an attribute that only sets Text
        ''' marks the field as hidden.
        ''' </summary>
        Dim _Visible As Boolean
    End Class

End Namespace
