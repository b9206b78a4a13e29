' Pairs one Schlag with the BOLAPerstellen that owns it and collects VmProbenDetail entries
' belonging to that Schlag.
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Schlaege
Imports FluentFTP

Namespace Valnonia
Public Class ProbeSchlag
    Public Property Parent As BOLAPerstellen
    Public Property Schlag As Schlag
    ''' <summary>
    ''' Created with the object rather than in the constructor, so the list starts empty instead of
    ''' Nothing.
    ''' </summary>
    Public Property ProbenListe As List(Of VmProbenDetail) = New List(Of VmProbenDetail)
    Public Sub New(p As BOLAPerstellen, S As Datenmodel.GrundDaten.Schlaege.Schlag)

        Parent = p
        Schlag = S

    End Sub
End Class

End Namespace
