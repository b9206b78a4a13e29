Namespace Bodenproben
    ''' <summary>
    ''' Soil-sample results read from a lab file: shown for checking, then stored.
    ''' </summary>
    Public Interface IBodenProbenErgebnis
        Sub Speichern()
        Function Show() As Boolean
    End Interface
End Namespace
