''' <summary>
''' Die Konfiguration aus der Anmeldung am Server (Stuff.Http.getAuthentication); dieselben Werte wie ProFluraConfiguration
''' </summary>
Public Class DorreTecConfiguration
    Inherits ProFluraConfiguration
End Class
