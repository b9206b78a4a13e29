Imports Datenmodel.Buchen
Imports Datenmodel.GrundDaten.Saetze
Imports Datenmodel.GrundDaten.Schlaege

''' <summary>
''' The bookings listed for a field (SchlagHeader.BuchungsFilter, also used by the timeline rows)
''' and the proposed or planned bookings of a set (FilterSatzBuchungen).
''' </summary>
Public Class BuchungslisteFilterTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so these fields get fresh Ids per test. Satz1 and
    ''' Satz2 differ only by Id.
    ''' </summary>
    Private ReadOnly Feld As New Schlag(Nothing) With {.Id = Guid.NewGuid}
    Private ReadOnly Satz1 As New Satz(Nothing) With {.Id = Guid.NewGuid}
    Private ReadOnly Satz2 As New Satz(Nothing) With {.Id = Guid.NewGuid}

    ''' <summary>
    ''' Every booking gets its own Sammelbuchung carrying status and area. The field falls back to
    ''' Feld through If, and a Satz of Nothing stands for a booking on the whole field.
    ''' </summary>
    Private Function Buchung(Status As BuchungsStatus, Optional Satz As Satz = Nothing, Optional Bereich As BuchungsBereich = BuchungsBereich.Pflanzenschutz, Optional Schlag As Schlag = Nothing) As BuchungsZuordnung
        Dim SB As New Sammelbuchung(Nothing, Bereich) With {.Status = Status}
        Return New BuchungsZuordnung(Nothing) With {.Schlag = If(Schlag, Feld), .Satz = Satz, .Sammelbuchung = SB}
    End Function

    <Fact>
    Public Sub BuchungenDesFeldesNachStatus()
        Dim Filter As New SchlagHeader.BuchungsFilter
        ' Nothing is listed before a field is chosen.
        Assert.False(Filter.Filter(Buchung(BuchungsStatus.Gebucht)))

        ' Without a Status, every status passes, a proposal as well as a booked entry. Only the
        ' field must match.
        Filter.Schlag = Feld
        Assert.True(Filter.Filter(Buchung(BuchungsStatus.Gebucht)))
        Assert.True(Filter.Filter(Buchung(BuchungsStatus.VorschlagTaskdata)))
        Assert.False(Filter.Filter(Buchung(BuchungsStatus.Gebucht, Schlag:=New Schlag(Nothing) With {.Id = Guid.NewGuid})))

        ' Setting Auftrag narrows the list to that exact status, so booked and planned entries
        ' drop out.
        Filter.Status = BuchungsStatus.Auftrag
        Assert.True(Filter.Filter(Buchung(BuchungsStatus.Auftrag)))
        Assert.False(Filter.Filter(Buchung(BuchungsStatus.Gebucht)))
        Assert.False(Filter.Filter(Buchung(BuchungsStatus.Planung)))

        ' Any proposal status stands for all proposals.
        Filter.Status = BuchungsStatus.VorschlagAutodoku
        Assert.True(Filter.Filter(Buchung(BuchungsStatus.VorschlagAgriRouter)))
        Assert.False(Filter.Filter(Buchung(BuchungsStatus.Planung)))
    End Sub

    <Fact>
    Public Sub BuchungenEinesSatzesUndDesGanzenFeldes()
        ' With a set chosen, whole-field bookings (no Satz) still pass, but those of another set
        ' do not.
        Dim Filter As New SchlagHeader.BuchungsFilter With {.Schlag = Feld, .Satz = Satz1}
        Assert.True(Filter.Filter(Buchung(BuchungsStatus.Gebucht, Satz1)))
        Assert.True(Filter.Filter(Buchung(BuchungsStatus.Gebucht)))
        Assert.False(Filter.Filter(Buchung(BuchungsStatus.Gebucht, Satz2)))

        ' Deletion is read from the shared Sammelbuchung, not from the assignment itself.
        Dim Geloescht = Buchung(BuchungsStatus.Gebucht, Satz1)
        Geloescht.Sammelbuchung.geloescht = True
        Assert.False(Filter.Filter(Geloescht))
    End Sub

    <Fact>
    Public Sub VorgeschlageneUndGeplanteBuchungenEinesSatzesOhneBeweidung()
        ' No field is set here. Proposals and plans of Satz1 or of no set pass, while booked
        ' entries and those of Satz2 fail. The Weide area fails even for Satz1.
        Dim Filter As New FilterSatzBuchungen With {.Satz = Satz1}
        Assert.True(Filter.Filter(Buchung(BuchungsStatus.VorschlagAutodoku, Satz1)))
        Assert.True(Filter.Filter(Buchung(BuchungsStatus.Planung)))
        Assert.False(Filter.Filter(Buchung(BuchungsStatus.Gebucht, Satz1)))
        Assert.False(Filter.Filter(Buchung(BuchungsStatus.Planung, Satz2)))
        Assert.False(Filter.Filter(Buchung(BuchungsStatus.Planung, Satz1, BuchungsBereich.Weide)))
    End Sub
End Class
