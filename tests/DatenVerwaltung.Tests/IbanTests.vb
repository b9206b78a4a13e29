Imports DatenVerwaltung
Imports Datenmodel.GrundDaten

''' <summary>
''' The owner dialog accepts an IBAN only when its check digits are right (ISO 7064 mod 97).
''' </summary>
Public Class IbanTests
    Inherits DeutscheKultur

    Private Shared Function Pruefe(Iban As String) As String
        Dim vm As New VMEigner With {.Daten = New Eigentuemer.Eigner(Nothing)}
        vm.IBAN = Iban
        Return vm("IBAN")
    End Function

    <Fact>
    Public Sub GueltigeIbanMitUndOhneLeerzeichen()
        Assert.Equal("", Pruefe("DE89 3704 0044 0532 0130 00"))
        Assert.Equal("", Pruefe("de89370400440532013000"))
        Assert.Equal("", Pruefe("GB82WEST12345698765432"))
    End Sub

    <Fact>
    Public Sub FalschePruefzifferOderZuKurz()
        Assert.Equal("IBAN ungültig", Pruefe("DE89 3704 0044 0532 0130 01"))
        Assert.Equal("IBAN ungültig", Pruefe("DE88370400440532013000"))
        Assert.Equal("IBAN ungültig", Pruefe("DE89"))
    End Sub

    ''' <summary>
    ''' The field is optional; the stored IBAN drops the blanks the user typed.
    ''' </summary>
    <Fact>
    Public Sub LeereIbanIstErlaubtUndGespeichertOhneLeerzeichen()
        Dim vm As New VMEigner With {.Daten = New Eigentuemer.Eigner(Nothing)}
        Assert.Equal("", vm("IBAN"))
        vm.IBAN = "DE89 3704 0044 0532 0130 00"
        Assert.Equal("DE89370400440532013000", vm.Daten.IBAN)
    End Sub
End Class
