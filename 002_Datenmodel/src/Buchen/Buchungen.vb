' Builds and loads the whole booking data layer for one data model in a fixed order.
' Sammelbuchungen and BuchungsZuordnungen are created and linked before either loads; then every
' detail singleton is cleared with ResetAll and reloaded with Init. Vorlagen must exist before
' BeratungsDetails and VorlagenDetail load, and VorlagenDetail receives it directly. Most Init
' calls stop the sequence and return False on failure. For the old Access backend, deleted
' collective bookings are pruned afterwards and oversized areas are capped.
Namespace Buchen
Public Class Buchungen
    Public Property Sammelbuchungen As SammelBuchungen

    Public Property BuchungsZuordnungen As BuchungsZuordnungen

    ''' <summary>
    ''' Datenhaltung für die Listen und Datenhaltung der Nutzdaten für die verschiedenen Buchungsarten
    ''' </summary>
    Public Property Vorlagen As Vorlagen

    ''' <summary>
    ''' Datenhaltung für die Details der Nutzdaten für die verschiedenen Buchungsarten
    ''' </summary>
    Public Property VorlagenDetail As VorlagenDetails
    ''' <summary>
    ''' Datenhaltung für die Maßnahmendaten der verschiedenen Arten
    ''' </summary>
    Public Property BeratungsBilder As BeratungsBilder

    Public Property Verbundbuchungen As VerbundBuchungen

    Public Property TrackingSequenzen As TrackingSequenzen
    Public Property BeaconZuordnungen As BeaconZuordnungen
    Public Property IsoXmlBuchungsInfos As IsoXmlBuchungsInfos

    ''' <summary>
    ''' Returns False as soon as a checked Init fails, leaving later parts unloaded. The results of
    ''' IsoXmlBuchungsInfos, Sammelbuchungen, BuchungsZuordnungen and TrackingSequenzen Init are
    ''' ignored.
    ''' </summary>
    Friend Function Init(Datenmodel As Daten) As Boolean
        Dim t1 As Date = Now
        Me.IsoXmlBuchungsInfos = New IsoXmlBuchungsInfos(Datenmodel)
        Me.IsoXmlBuchungsInfos.Init()
        Sammelbuchungen = New SammelBuchungen(Datenmodel)
        Me.BuchungsZuordnungen = New BuchungsZuordnungen(Datenmodel)
        ' The link is set before Sammelbuchungen.Init so that loading can already reach the
        ' assignments.
        Sammelbuchungen.BuchungsZuordnungen = BuchungsZuordnungen
        Sammelbuchungen.Init()
        BuchungsZuordnungen.Init()
        ' All detail tables are cleared first, so an Init failure partway through never leaves
        ' stale rows from an earlier load in the lists not yet reloaded.
        PSRahmenDetails.Instance(Datenmodel).ResetAll()
        BEDetails.Instance(Datenmodel).ResetAll()
        WADetails.Instance(Datenmodel).ResetAll()
        ERDetails.Instance(Datenmodel).ResetAll()
        WeideDetails.Instance(Datenmodel).ResetAll()

        NminDetails.Instance(Datenmodel).ResetAll()
        KoDetails.Instance(Datenmodel).ResetAll()
        BeratungsDetails.Instance(Datenmodel).ResetAll()
        SonstigeDetails.Instance(Datenmodel).ResetAll()
        PSDetails.Instance(Datenmodel).ResetAll()
        MDDetails.Instance(Datenmodel).ResetAll()
        WDDetails.Instance(Datenmodel).ResetAll()
        ArtenGLDetails.Instance(Datenmodel).ResetAll()
        If Not PSRahmenDetails.Instance(Datenmodel).Init() Then Return False
        If Not BEDetails.Instance(Datenmodel).Init() Then Return False
        If Not WADetails.Instance(Datenmodel).Init() Then Return False
        If Not ERDetails.Instance(Datenmodel).Init() Then Return False
        If Not NminDetails.Instance(Datenmodel).Init() Then Return False
        If Not KoDetails.Instance(Datenmodel).Init() Then Return False
        If Not SonstigeDetails.Instance(Datenmodel).Init() Then Return False

        If Not PSDetails.Instance(Datenmodel).Init() Then Return False
        If Not MDDetails.Instance(Datenmodel).Init() Then Return False
        If Not WDDetails.Instance(Datenmodel).Init() Then Return False

        If Not ArtenGLDetails.Instance(Datenmodel).Init() Then Return False
        If Not WeideDetails.Instance(Datenmodel).Init() Then Return False


        ' Vorlagen is loaded here because BeratungsDetails and VorlagenDetail below both come
        ' after it.
        Me.Vorlagen = New Vorlagen(Datenmodel)
        If Not Vorlagen.Init() Then Return False
        If Datenmodel.altesAccess Then
            ' Only created for the old Access backend; otherwise the field stays Nothing.
            BeratungsZuordnungsListe = New Dictionary(Of Integer, Sammelbuchung)
        End If

        If Not BeratungsDetails.Instance(Datenmodel).Init() Then Return False
        Me.BeratungsBilder = New BeratungsBilder(Datenmodel)
        If Not BeratungsBilder.Init() Then Return False
        VorlagenDetail = New VorlagenDetails(Datenmodel) With {.Vorlagen = Me.Vorlagen}
        If Not VorlagenDetail.Init() Then Return False

        Verbundbuchungen = New VerbundBuchungen(Datenmodel)
        If Not Verbundbuchungen.Init() Then Return False
        Me.TrackingSequenzen = New TrackingSequenzen(Datenmodel)
        TrackingSequenzen.Init()
        Me.BeaconZuordnungen = New BeaconZuordnungen(Datenmodel)
        If Not BeaconZuordnungen.Init() Then Return False
        If Datenmodel.altesAccess Then
            ' Counts down by index so that removing an entry inside the loop only moves positions
            ' already visited.
            For id = Sammelbuchungen.SammelbuchungsListe.Values.Count - 1 To 0 Step -1
                Dim buchung = Sammelbuchungen.SammelbuchungsListe.Values(id)
                If buchung.geloescht Then
                    For Each ko In buchung.Zuordnungen
                        ' A deleted booking's assignments are removed from the global assignment
                        ' list too, so none points to a booking that is gone.
                        BuchungsZuordnungen.BuchungsZuordnungsListe.Remove(ko.Id)
                    Next
                    Sammelbuchungen.SammelbuchungsListe.Remove(buchung.Id)
                End If
            Next
            For Each bz In BuchungsZuordnungen.BuchungsZuordnungsListe.Values
                ' Caps the used area at the record's area, so an area of 12 against a record area
                ' of 10 sets Teilflaeche to 10; records without Satz are skipped.
                If bz.Satz IsNot Nothing AndAlso
                bz.Einsatzflaeche > bz.Satz.Flaeche Then
                    bz.Teilflaeche = bz.Satz.Flaeche
                End If
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Keyed by integer, and only allocated when the old Access backend is in use.
    ''' </summary>
    Friend BeratungsZuordnungsListe As Dictionary(Of Integer, Sammelbuchung)

End Class
End Namespace
