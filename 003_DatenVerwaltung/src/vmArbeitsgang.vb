' View model for editing one Arbeitsgang. The constructor fills two lists with the distinct
' Kulturgruppen and Kulturkategorien of the current year's Schlaege. ItemCheck validates the Name
' column and refreshes DatenOK, which reports only that result.
Imports Datenmodel


Public Class vmArbeitsgang
    Inherits ViewModellMaster

    Public Property Daten As Datenmodel.GrundDaten.Arbeitsgaenge.Arbeitsgang

    Private _AktuellerModus As ArbeitsgangTyp
    Public Property AktuellerModus As ArbeitsgangTyp
        Get
            Return _AktuellerModus
        End Get
        Set(value As ArbeitsgangTyp)
            _AktuellerModus = value
            OnPropertyChanged("AktuellerModus")
        End Set
    End Property

    Public Property KultruGruppenListe As New List(Of Datenmodel.GrundDaten.KulturGruppen.KulturGruppe)
    Public Property KategorieListe As New List(Of Datenmodel.Stammdaten.KulturKategorien.KulturKategorie)

    Public Sub New()

        ' Group By merges fields that share a main crop group, so each group appears once;
        ' Schlaege of other Erntejahre are ignored.
        For Each Gruppe In (From KG In DModell.Grunddaten.Schlaege.SchlagListe.Values
                        Where KG.Erntejahr = DModell.AktuellesJahr Group By Kulturgruppe = KG.Hauptkultur.Kulturgruppe Into Group)
            KultruGruppenListe.Add(Gruppe.Kulturgruppe)
        Next
        For Each k In (From KG In DModell.Grunddaten.Schlaege.SchlagListe.Values
                       Where KG.Erntejahr = DModell.AktuellesJahr Group By KulturKategorie = KG.Hauptkultur.Kulturgruppe.KulturKategorie Into Group)
            KategorieListe.Add(k.KulturKategorie)
        Next

    End Sub

    Public ReadOnly Property DatenOK As Boolean
        Get
            ' False until ItemCheck has run for Name, since bName starts out False.
            Return bName
        End Get
    End Property
    Dim bName As Boolean
    Public Function ItemCheck(columnName As String) As String
        Dim Result As String = ""
        Select Case columnName
            Case "Name"
                ' Result is handed to WertCheck, and whatever it holds afterwards is returned as
                ' the column's error text.
                bName = Prüfen.WertCheck(Me.Daten.Name, Result, 3, False, False, Nothing, 0, False)
        End Select
        ' DatenOK reads a stored flag, so bindings learn of a change only through this
        ' notification.
        OnPropertyChanged("DatenOK")
        Return Result
    End Function
End Class
