' Creates one locked control entry whose key is derived from a reference id, then either queues
' its save statements or registers it in the in-memory control map.
Namespace GrundDaten
    Partial Public Class LeerDBFuellen

        Private Sub AddKontrolle(Id As Integer, Name As String, EH As Integer, KontrolleKategorie As Integer,
                                 KulturKategorie As Integer, KulturGruppe As String)
            Dim Neu As New KontrollWerte.Kontrolle(GDaten.KontrollWerte)
            Neu.CreateNewId()
            Neu.Insert = True
            ' Replaces the freshly created id with one computed from the reference id, so the same
            ' reference id always maps to the same key.
            Neu.Id = Datenmodel.Stuff.KeyFunktionen.GetUUIDfromValue(Datenmodel.Stuff.KeyFunktionen.UUIDArt.Kontrolle, Id)

            Neu.ReferenzID = Id
            Neu.Name = Name
            Neu.KontrollEH =  SDaten.DosierEH.getEinheit(EH)
            Neu.KontrollKategorie = SDaten.KontrollKategorie.GetElement(KontrolleKategorie)
            Neu.KulturKategorie = DirectCast(SDaten.KulturKategorie.GetElement(KulturKategorie), Datenmodel.Stammdaten.KulturKategorien.KulturKategorie)
            ' A blank group leaves the entry without a culture group; a non-GUID text makes
            ' Guid.Parse throw.
            If Not String.IsNullOrWhiteSpace(KulturGruppe) Then Neu.KulturGruppe = DirectCast(GDaten.KulturGruppen.Item(Guid.Parse(KulturGruppe)), KulturGruppen.KulturGruppe)
            Neu.Gesperrt = True
            ' When saving, the statements are collected in Querys to run later; otherwise the
            ' entry exists only in memory.
            If speichern Then
                Querys.AddRange(Neu.Speichern(False, False))
            Else
                GDaten.KontrollWerte.addToMap(Neu)
            End If
        End Sub

    End Class
End Namespace
