' Loads plant-protection indications from the PSIndikation table, keeps them in IndikationsListe
' by Guid, and marks this master as a HauptKlasse. addToMap can be called from any thread: it
' moves itself onto the data model's dispatcher thread, then makes the indication's agent list
' point at this exact instance before the base registration. ElementIsCreated runs when an object
' is built from a row: if an object with the same Id is already held, it copies that object's
' KulturListe onto the new one, so reloading an indication does not lose its cultures.
Imports Datenmodel.Betriebsmittel.Pflanzenschutz
Imports Datenmodel.Fachdaten

Namespace Betriebsmittel

    Public Class PsIndikationen
        Inherits DatenMaster


        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            HauptKlasse = True
            Variablenname = NameOf(IndikationsListe)
            MyType = GetType(PsIndikation)
            _datenArt = Stuff.KeyFunktionen.UUIDArt.PSIndikation


            ' Maps every PsIndikation property to a column; some take an empty first argument, and
            ' only PSmittel and IndiHinweis also name a key kind, PSmittel with "Id" as fourth
            ' argument.
            Tabelle = New Datenbank.Tabelle(Me, "PSIndikation", "tblPsIndi",
                                            New Dictionary(Of String, Spalte) From
                                            {
                                            {NameOf(PsIndikation.Id), New Spalte("IndNr", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.PSIndikation)},
                                            {NameOf(PsIndikation.geloescht), New Spalte("Ausblenden", Datenbank.DatenArt.BOOL)},
                                            {NameOf(PsIndikation.Name), New Spalte("IndiOnline", Datenbank.DatenArt.VARCHAR(150))},
                                            {NameOf(PsIndikation.ZulassungNr), New Spalte("IndNr", Datenbank.DatenArt.VARCHAR(20))},
                                            {NameOf(PsIndikation.Regelmenge), New Spalte(NameOf(PsIndikation.Regelmenge), Datenbank.DatenArt.VARCHAR(255))},
                                            {NameOf(PsIndikation.Aufwand), New Spalte("", Datenbank.DatenArt.LONGTEXT)},
                                            {NameOf(PsIndikation.Wartezeit), New Spalte(NameOf(PsIndikation.Wartezeit), Datenbank.DatenArt.VARCHAR(3))},
                                            {NameOf(PsIndikation.AbstandEH), New Spalte(NameOf(PsIndikation.AbstandEH), Datenbank.DatenArt.VARCHAR(1))},
                                            {NameOf(PsIndikation.Datenstand), New Spalte(NameOf(PsIndikation.Datenstand), Datenbank.DatenArt.DATETIME)},
                                            {NameOf(PsIndikation.ZulassungsEnde), New Spalte(NameOf(PsIndikation.ZulassungsEnde), Datenbank.DatenArt.DATETIME)},
                                            {NameOf(PsIndikation.Zeitpunkt), New Spalte(NameOf(PsIndikation.Zeitpunkt), Datenbank.DatenArt.LONGTEXT)},
                                            {NameOf(PsIndikation.ZeitpunktCODE), New Spalte("", Datenbank.DatenArt.VARCHAR(30))},
                                            {NameOf(PsIndikation.NutzCODE), New Spalte("", Datenbank.DatenArt.VARCHAR(30))},
                                            {NameOf(PsIndikation.EPPOcode), New Spalte("", Datenbank.DatenArt.VARCHAR(6))},
                                            {NameOf(PsIndikation.Zulassungsart), New Spalte("Zulasungsart", Datenbank.DatenArt.INT)},
                                            {NameOf(PsIndikation.Von), New Spalte("Zulasungsart", Datenbank.DatenArt.INT)},
                                            {NameOf(PsIndikation.Bis), New Spalte("Zulasungsart", Datenbank.DatenArt.INT)},
                                            {NameOf(PsIndikation.MaxAnwendung), New Spalte(NameOf(PsIndikation.MaxAnwendung), Datenbank.DatenArt.INT)},
                                            {NameOf(PsIndikation.MaxKultur), New Spalte(NameOf(PsIndikation.MaxKultur), Datenbank.DatenArt.INT)},
                                            {NameOf(PsIndikation.AbstandVON), New Spalte(NameOf(PsIndikation.AbstandVON), Datenbank.DatenArt.INT)},
                                            {NameOf(PsIndikation.AbstandBIS), New Spalte(NameOf(PsIndikation.AbstandBIS), Datenbank.DatenArt.INT)},
                                            {NameOf(PsIndikation.PSmittel), New Spalte("PSNr", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Pflanzenschutzmittel, "Id")},
                                            {NameOf(PsIndikation.IndiHinweis), New Spalte(NameOf(PsIndikation.IndiHinweis), Datenbank.DatenArt.VARCHAR(6), Stuff.KeyFunktionen.UUIDArt.Stammdaten)},
                                            {NameOf(PsIndikation.UnterGlas), New Spalte(NameOf(PsIndikation.UnterGlas), Datenbank.DatenArt.BOOL)},
                                            {NameOf(PsIndikation.Beize), New Spalte(NameOf(PsIndikation.Beize), Datenbank.DatenArt.BOOL)},
                                            {NameOf(PsIndikation.Jungpflanzen), New Spalte("", Datenbank.DatenArt.BOOL)},
                                            {NameOf(PsIndikation.Splittbar), New Spalte(NameOf(PsIndikation.Splittbar), Datenbank.DatenArt.BOOL)},
                                            {NameOf(PsIndikation.Hoehenbezug), New Spalte("Höhenbezug", Datenbank.DatenArt.BOOL)},
                                            {NameOf(PsIndikation.Laubwand), New Spalte("", Datenbank.DatenArt.BOOL)},
                                            {NameOf(PsIndikation.Abgelaufen), New Spalte("", Datenbank.DatenArt.BOOL)},
                                            {NameOf(PsIndikation.AusPSMliste), New Spalte("AusPSMListe", Datenbank.DatenArt.BOOL)}
                                         }, False)

        End Sub

        ''' <summary>
        ''' ElementIsCreated looks up earlier objects here by Id.
        ''' </summary>
        Public Property IndikationsListe As New ObservableDictionary(Of Guid, PsIndikation)


        Public Overrides Function addToMap(o2 As Object) As Object
            Dim indikation As PsIndikation = o2


            ' If no dispatcher exists, the null-conditional gives Nothing and If turns it into
            ' True, so the code runs directly. On a foreign thread the same call is re-run
            ' synchronously at Send priority on the dispatcher thread, where the check passes, and
            ' its result is returned.
            If Not If(Datenmodel.Dispatcher?.CheckAccess(), True) Then Return Datenmodel.Dispatcher.Invoke(System.Windows.Threading.DispatcherPriority.Send, New Func(Of Object)(Function() addToMap(indikation)))

            'Liste korrigieren
            If Not IsNothing(indikation.PSmittel) AndAlso Not indikation.PSmittel.Indikationen.Contains(indikation) Then
                ' Contains only found no equal object, so an older instance with the same Id may
                ' still be listed. If instance A with Id X is there and B with Id X arrives, A is
                ' removed and B added, leaving one entry per Id.
                Dim doppelt = indikation.PSmittel.Indikationen.FirstOrDefault(Function(e) e.Id = indikation.Id)
                If Not IsNothing(doppelt) Then indikation.PSmittel.Indikationen.Remove(doppelt)
                indikation.PSmittel.Indikationen.Add(indikation)
            End If


            ' The base registration happens only after the agent's list has been corrected.
            Return MyBase.addToMap(indikation)
        End Function

        Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object

            ' o is late-bound here, so Id and KulturListe are resolved at run time on the
            ' PsIndikation instance.
            If IndikationsListe.ContainsKey(o.Id) Then
                Dim indikation = IndikationsListe(o.Id)
                ' The new object takes over the list reference itself, so both objects share one
                ' KulturListe.
                o.KulturListe = indikation.KulturListe
            End If

            ' The base handler always runs, whether or not an earlier object was found.
            Return MyBase.ElementIsCreated(o, row)

        End Function

    End Class

End Namespace
