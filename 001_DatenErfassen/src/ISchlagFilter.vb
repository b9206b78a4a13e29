''' <summary>
''' Field filter contract: year, farm, list-or-map mode, active flag, with change callbacks.
''' </summary>
Public Interface ISchlagFilter


    Property AktuellesJahr As Integer
    Property AktuellerBetrieb As Datenmodel.GrundDaten.Betriebe.Betrieb

    Sub OnFilterChanged()

    Property AktuellerModus As SchlagAnzeige
    Property FilterAktiv As Boolean

    Sub OnFilterAktivChanged()

End Interface
