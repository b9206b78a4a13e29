' Builds one standard KulturGruppe from literal values when filling an empty database. Depending
' on speichern, it either adds the group's save queries to Querys or registers the group directly
' in GDaten.KulturGruppen.
Imports Datenmodel.Datenbank
Imports Datenmodel.GrundDaten
Imports Datenmodel.Kultur
Imports Datenmodel.Kultur.KulturDaten
Imports Datenmodel.Kultur.KulturGruppen
Imports Datenmodel.Kultur.KulturVersion
Imports Datenmodel.Stammdaten.Bodenarten

Namespace GrundDaten

    Partial Public Class LeerDBFuellen

        Private Sub AddKulturGruppe(ByVal Id As String, ByVal ArgID As String, ByVal Name As String, ByVal PSCode As String, ByVal SortenCode As String, ByVal KulturKat As Integer, ByVal Container As Boolean, ByVal ECGruppe As Integer, ByVal Humuswirkung As Integer, ByVal Lagern As Boolean, ByVal Hatkatlog As Boolean, ByVal VolGewicht As Double)
			Dim grp As New KulturGruppen.KulturGruppe(GDaten.KulturGruppen)
			grp.CreateNewId()
			' The parsed Id replaces the one from CreateNewId, and a malformed string makes
			' Guid.Parse throw.
			grp.Id = Guid.Parse(Id)
			grp.Name = Name
			grp.PSCode = PSCode
			grp.SortenCode = SortenCode
			grp.KulturKategorie = SDaten.KulturKategorie.GetElement(KulturKat)
			grp.IstContainer = Container
			grp.ECGruppe = ECGruppe
			grp.Humuswirkung = Humuswirkung
			grp.Lagern = Lagern
			grp.HatKatalog = Hatkatlog
			grp.Standard = True
			' Category 7 with ECGruppe 0 becomes 150, while category 7 with 20 stays 20.
			If KulturKat = 7 AndAlso ECGruppe = 0 Then
				grp.ECGruppe = 150
			End If
            ' A blank ArgID leaves ArbeitsGruppenID unset; otherwise it is looked up in
            ' GDaten.KulturGruppen.
            If Not String.IsNullOrWhiteSpace(ArgID) Then
                grp.ArbeitsGruppenID = GDaten.KulturGruppen(Guid.Parse(ArgID))
            End If
            If speichern Then
				Querys.AddRange(grp.Speichern(False, False, Nothing))
			Else
				GDaten.KulturGruppen.addToMap(grp)
			End If
		End Sub

	End Class

End Namespace
