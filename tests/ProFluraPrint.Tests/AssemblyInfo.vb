' The reports read the shared data model (Daten.Instance), so the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Base of the report tests: numbers and dates are printed in the program's German format.
''' </summary>
Public MustInherit Class BerichtTest
    Protected Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
    End Sub
End Class
