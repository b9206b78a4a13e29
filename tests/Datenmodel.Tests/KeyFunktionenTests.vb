Imports Xunit
Imports Datenmodel.Stuff.KeyFunktionen

''' <summary>
''' Key encoding that every save and load goes through: integer and code keys of a kind in Guids.
''' </summary>
Public Class KeyFunktionenTests

    <Fact>
    Public Sub Ganzzahliger_Schluessel_wird_zur_Guid_und_zurueck()
        Dim g = GetUUIDfromValue(UUIDArt.Kultur, 116).Value
        Assert.Equal(New Guid("AAAAAAAA-AAAA-AAAA-0007-000000000116"), g)
        Assert.Equal(116, GetValueFromUUID(g))
        Assert.Equal(UUIDArt.Kultur, GetUUIDArt(g))
    End Sub

    <Fact>
    Public Sub Ohne_Wert_und_negative_Werte()
        Assert.Equal(New Guid("AAAAAAAA-AAAA-AAAA-0011-000000000000"), GetUUIDfromValue(UUIDArt.Schlag, Nothing))
        Assert.Equal(GetEMPTYUUID(UUIDArt.Schlag), GetUUIDfromValue(UUIDArt.Schlag, 0))
        ' Negative numbers are moved above 100000000, so they never meet a positive key.
        Assert.Equal(New Guid("AAAAAAAA-AAAA-AAAA-0011-000100000005"), GetUUIDfromValue(UUIDArt.Schlag, -5))
        Assert.Null(GetUUIDfromValue(UUIDArt.Schlag, 1.5))
    End Sub

    <Fact>
    Public Sub Zulassungsnummer_eines_Pflanzenschutzmittels_wird_zur_Guid_und_zurueck()
        Dim g = GetUUIDfromValue(UUIDArt.Pflanzenschutzmittel, "024567-00").Value
        Assert.Equal(New Guid("AAAAAAAA-AAAA-AAAA-0003-024567B00AAA"), g)
        Assert.Equal("024567-00", GetValueFromUUID(g))
    End Sub
End Class
