' Gathers the program's lookup catalogs into one object so callers reach every catalog through a
' single instance. Creating a Stammdaten builds a fresh instance of each catalog. Most catalogs
' are built by property initializers, which run in declaration order before the constructor body.
' Three catalogs take another catalog from this object as a constructor argument, so their
' declaration order matters. Only the animal-type catalog is built in the constructor, because it
' needs the IstServer flag.
Namespace Stammdaten
    Public Class Stammdaten

        ''' <summary>
        ''' IstServer goes to Tierarten and to no other catalog. By the time this body runs, every
        ''' initialized property below already holds its object, and Tierart is still Nothing until
        ''' the assignment.
        ''' </summary>
        Sub New(IstServer As Boolean)
            Tierart = New Tierarten(IstServer)
        End Sub

        ''' <summary>
        ''' Each initializer creates a new object for each Stammdaten instance, so two Stammdaten
        ''' objects never share a catalog through these defaults. The public setters still let a
        ''' caller replace any catalog afterwards.
        ''' </summary>
        Public Property Arbeitsziele As New Arbeitsziele()
        Public Property AuftragStati As New AuftragStati()
        Public Property Bewertung As New Bewertungen()
        Public Property BedarfsArt As New BedarfsArten()
        Public Property BBCHtyp As New BBCHtyp()
        Public Property BBCHcode As New BBCHCodes()
        Public Property NutzungsTyp As New NutzungsTypen()
        Public Property Zaehlmethode As New KontrollBefallstellen()
        Public Property PSKulturModell As New PSKulturgruppen()
        Public Property PreisEH As New PreisEH
        Public Property DosierEH As New DosierEH()
        Public Property KontrollEH As New Einheiten()
        Public Property NutzungsNr As New NutzungsNummern()
        Public Property ObstArten As New ObstArten()
        Public Property PSGrund As New PSGruende()
        Public Property PSWirkbereiche As New PSWirkbereiche()
        Public Property GefahrenKlassen As New GefahrenKlassen()
        Public Property SaatgutTyp As New SaatgutTyp()
        Public Property Schadschwelle As New Schadschwellen()
        Public Property Wasserfuehrung As New Wasserfuehrungen()
        Public Property Hangneigung As New Hangneigungen()
        Public Property WSGEinstufung As New WSGEinstufungen()
        Public Property WSGZone As New WSGZonen()
        Public Property BodenartGruppe As New BodenartGruppe()
        ''' <summary>
        ''' Bodenart receives the BodenartGruppe object at creation time. It works only because
        ''' BodenartGruppe is declared on the line above and is therefore already initialized. If
        ''' this line moved above that one, Nothing would be passed. A later assignment to
        ''' BodenartGruppe does not reach the instance Bodenart already holds.
        ''' </summary>
        Public Property Bodenart As New Bodenarten(BodenartGruppe)
        Public Property Baumform As New ObstBaumformen()
        Public Property MaschinenTyp As New MaschinenTyp()
        Public Property MaschinenAbrechnungsmodus As New MaschinenAbrechnung()
        Public Property Einsatzbereich As New Einsatzbereich()
        Public Property Abrechnungsmodus As New Abrechnungsmodus()
        Public Property PSKultur As New PSKulturen()
        Public Property PSAuflage As New PSAuflagen()
        Public Property PSZulassungsart As New PSZulassungsart()
        Public Property ZusatzInfo As New PSZusatzInfo()
        Public Property KontrollKategorie As New KontrollKategorie()
        Public Property KulturKategorie As New KulturKategorien()
        Public Property Verband As New Verbaende()
        Public Property Vermarktung As New Vermarktung()
        Public Property Region As New Regionen()
        Public Property DuengeModell As New DuengeModelle()
        Public Property NminHerkunft As New NminHerkunft()
        ''' <summary>
        ''' This property has no initializer because its value depends on the constructor argument.
        ''' No initializer in this class reads Tierart, since it would still be Nothing at that
        ''' point.
        ''' </summary>
        Public Property Tierart As Tierarten
        Public Property Haltungsform As New HaltungsFormen()
        Public Property MitarbeiterFunktion As New MitarbeiterFunktion()
        Public Property MitarbeiterQualifikation As New MitarbeiterQualifikation()
        Public Property OptionStartJahr As New OptionStartJahr()
        Public Property ReferenzTyp As New ReferenzTypen
        Public Property WirtschaftsduengerTyp As New WirtschaftsduengerTypen
        ''' <summary>
        ''' PKlasse, KKlasse, MgKlasse and CaKlasse are four separate BodenProbeFarben objects of
        ''' the same type. Each one can be changed or replaced without affecting the others.
        ''' </summary>
        Public Property PKlasse As New BodenProbeFarben
        Public Property KKlasse As New BodenProbeFarben
        Public Property MgKlasse As New BodenProbeFarben
        Public Property CaKlasse As New BodenProbeFarben
        Public Property NutzTyp As New NutzTypen
        Public Property BetriebsTyp As New BetriebsTypen()
        Public Property ObstPrognoseApfelwickler As New ObstPrognoseApfelwickler()
        Public Property ObstPrognoseRegenflecken As New ObstPrognoseRegenflecken()
        Public Property ObstPrognoseSchorf As New ObstPrognoseSchorf()
        Public Property ObstOptimierungSpritzung As New ObstOptimierungSpritzung()
        Public Property StoffStromTyp As New StoffStromTypen()
        Public Property StuetzPfahl As New StuetzPfahl()
        Public Property EinzelPfahl As New EinzelPfahl()
        Public Property Drahtgeruest As New Drahtgeruest()
        Public Property Netzfarbe As New Netzfarbe()
        Public Property AnlagenHoehe As New AnlagenHoehe()
        Public Property Seitennetz As New SeitenNetz
        Public Property Ankerpflanze As New AnkerPflanzen
        Public Property AnkerPosition As New AnkerPflanzePosition
        Public Property SaumTyp As New SaumInfo()
        Public Property Reinigungsverfahren As New Reinigungsverfahren()
        Public Property BodenKlimaRaum As New Bodenklimaraum()
        Public Property WasserErosion As New WasserErosion()
        Public Property WindErosion As New WindErosion()
        Public Property ArtenReichtumsHinweise As New ArtenrichtumsHinweise()
        ''' <summary>
        ''' ArtenReichtumsWerte depends on ArtenReichtumsHinweise in the same way. It gets the
        ''' object built on the previous line, so that declaration must stay first.
        ''' </summary>
        Public Property ArtenReichtumsWerte As New ArtenreichtumsWerte(ArtenReichtumsHinweise)
        Public Property ZugeordneteNummer As New ZugeordneteNummern()
        Public Property ValnoniaKultur As New BolpapKulturen()
        Public Property DokumentKategorie As New DokumentKategorie()
        ''' <summary>
        ''' DokumentTyp is built from the DokumentKategorie instance declared just above. Replacing
        ''' DokumentKategorie later leaves DokumentTyp bound to the original object.
        ''' </summary>
        Public Property DokumentTyp As New DokumentTypen(DokumentKategorie)
        ''' <summary>
        ''' Reinigung1, Reinigung2 and Reinigung3 all return the current Reinigungsverfahren object.
        ''' A change made through any of the three shows in all of them. Assigning a new
        ''' Reinigungsverfahren redirects all three together, because nothing is cached.
        ''' </summary>
        Public ReadOnly Property Reinigung1 As Reinigungsverfahren
            Get
                Return Reinigungsverfahren
            End Get
        End Property
        Public ReadOnly Property Reinigung2 As Reinigungsverfahren
            Get
                Return Reinigungsverfahren
            End Get
        End Property
        Public ReadOnly Property Reinigung3 As Reinigungsverfahren
            Get
                Return Reinigungsverfahren
            End Get
        End Property
        ''' <summary>
        ''' From here to the end of the class, each catalog is built independently with a
        ''' parameterless constructor and no dependency on other properties. These lines can be
        ''' reordered without changing the result.
        ''' </summary>
        Public Property LagerEinheit As New LagerEinheit()
        Public Property PSMEndeStatus As New PSMEndeStatus()
        Public Property AuswaschungsKlasse As New AuswaschungsKlasse()
        Public Property IndiHinweis As New IndiHinweise()
        Public Property PSZeitpunkt As New PSZeitpunkt
        Public Property Zwischenveredelung As New Zwischenveredelung
        Public Property PflanzgutTyp As New PflanzgutTyp
        Public Property PflanzgutHerkunft As New PflanzgutHerkunft()
        Public Property Verfrueht As New Verfruehung()
        Public Property Bewaesserungtechnik As New Bewaesserungstechnik
        Public Property Lueftung As New Lueftung
        Public Property BeetAbdeckung As New BeetAbdeckung
        Public Property ZwischenzeilenAbdeckung As New ZwischenzeilenAbdeckung
        Public Property Ueberdachung As New Ueberdachung
        Public Property Vogelschutz As New Vogelschutz
        Public Property KulturPause As New KulturPause
        Public Property PflanzSystem As New PflanzSystem
        Public Property PSNutzCode As New PSNutzCode
    End Class
End Namespace
