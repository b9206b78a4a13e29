Imports System.Globalization
Imports System.Threading

' The tests share the data model's single instance, whose first creation is not thread-safe.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program runs under a German culture; several rules read and write numbers as text in the
''' current culture.
''' </summary>
Public MustInherit Class DeutscheKultur
    Protected Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
    End Sub
End Class
