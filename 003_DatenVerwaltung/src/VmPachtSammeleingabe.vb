Imports Datenmodel.GrundDaten

''' <summary>
''' Lease data entered once for several parcels. Values left empty (Nothing) keep each parcel's
''' own value.
''' </summary>
Public Class VmPachtSammeleingabe
    Inherits ViewModellMaster

    Public Property FlurstücksListe As List(Of Flurstuecke.Flurstueck)
    Public Property PachtEnde As Date?
    Public Property PachtFälligkeit As String
    Public Property PachtPreis As Double?
    ''' <summary>True when PachtPreis is the rent for all parcels together, not per hectare.</summary>
    Public Property IstGesamtpacht As Boolean

    ''' <summary>
    ''' Contract end as chosen in the dialog: "h/yyyy" is the end of half-year h of that year
    ''' ("1/2025" = 30.06.2025, "2/2025" = 31.12.2025); "0" or anything else sets no end date.
    ''' </summary>
    Public Property PachtEndeText As String
        Get
            If PachtEnde Is Nothing Then Return "0"
            Return If(PachtEnde.Value.Month <= 6, "1/", "2/") & PachtEnde.Value.Year
        End Get
        Set(value As String)
            Dim Teile = If(value, "").Split("/"c)
            Dim Halbjahr, Jahr As Integer
            If Teile.Length = 2 AndAlso Integer.TryParse(Teile(0), Halbjahr) AndAlso Integer.TryParse(Teile(1), Jahr) AndAlso (Halbjahr = 1 OrElse Halbjahr = 2) Then
                PachtEnde = If(Halbjahr = 1, New Date(Jahr, 6, 30), New Date(Jahr, 12, 31))
            Else
                PachtEnde = Nothing
            End If
        End Set
    End Property
End Class
