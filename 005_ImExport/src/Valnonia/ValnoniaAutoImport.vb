Namespace Valnonia
    ''' <summary>
    ''' The periodic import of lab results: new files of the farm's SFTP folder "ausgang" are
    ''' downloaded to the farm's document folder (Stuff.DungePfad, where the booking's PDF and the
    ''' documents view read them), each JSON result is booked with its PDFs, the handled files are
    ''' marked read (".old") and read files older than 21 days are deleted.
    ''' </summary>
    Public Class ValnoniaAutoImport
        Public Sub Import()
            Dim Client As New ValnoniaFtpClient
            Dim Dateien = Client.DateienLesen()
            Dim Leser As New Ergebnis.BOLAPeinlesen With {.FilePath = Datenmodel.Stuff.DungePfad(Datenmodel.Daten.Instance.IstMandantenVersion, Datenmodel.Daten.Instance.BetriebsId)}
            IO.Directory.CreateDirectory(Leser.FilePath)
            For Each D In Dateien
                IO.File.WriteAllBytes(IO.Path.Combine(Leser.FilePath, D.Key), D.Value.ToArray)
                Leser.FileList.Add(D.Key)
            Next
            Dim Gelesen As New List(Of String)
            For Each Name In Leser.FileList.Where(Function(N) N.ToLower.EndsWith(".json")).ToList
                Dim Erledigt = Leser.ReadProbe(IO.Path.Combine(Leser.FilePath, Name))
                If Erledigt IsNot Nothing Then Gelesen.AddRange(Erledigt)
            Next
            Leser.Speichern()
            If Gelesen.Count > 0 Then Client.ReNameFiles(Gelesen)
            If Client.FilesToDelete.Count > 0 Then Client.DeleteFiles()
        End Sub
    End Class
End Namespace
