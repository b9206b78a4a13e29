' Groups the twelve storage data sets and brings them up in two phases. Init first constructs
' every set against the same Daten model and then calls each set's Init in a fixed order. It stops
' at the first one that reports failure. Sites, cells and usages are initialised before the sets
' that refer to them, such as incidents and pest checks, which attach themselves to their usage as
' they are created.
Namespace Lagerung
    Public Class Lagerung
        Public Property LagerStandorte As LagerStandorte

        Public Property LagerZellen As LagerZellen

        Public Property Lagernutzungen As LagerNutzungen

        Public Property LagerReinigungen As LagerReinigungen

        Public Property Einlagerungen As Einlagerungen

        Public Property LagerKontrollen As LagerKontrollen

        Public Property LagerBehandlungen As LagerBehandlungen

        Public Property LagerBelueftungen As LagerBelueftungen

        Public Property LagerVorfaelle As LagerVorfaelle

        Public Property LagerSchaedlinge As LagerSchaedlinge

        Public Property Umlagerungen As Umlagerungen

        Public Property Auslagerungen As Auslagerungen


        Public Function Init(Datenmodel As Daten) As Boolean
            ' All twelve objects are constructed before any Init runs, so every property already
            ' holds an object while loading is under way.
            LagerStandorte = New LagerStandorte(Datenmodel)
            LagerZellen = New LagerZellen(Datenmodel)
            Lagernutzungen = New LagerNutzungen(Datenmodel)
            LagerReinigungen = New LagerReinigungen(Datenmodel)
            Einlagerungen = New Einlagerungen(Datenmodel)
            LagerKontrollen = New LagerKontrollen(Datenmodel)
            LagerBehandlungen = New LagerBehandlungen(Datenmodel)
            LagerBelueftungen = New LagerBelueftungen(Datenmodel)
            LagerVorfaelle = New LagerVorfaelle(Datenmodel)
            LagerSchaedlinge = New LagerSchaedlinge(Datenmodel)
            Umlagerungen = New Umlagerungen(Datenmodel)
            Auslagerungen = New Auslagerungen(Datenmodel)
            ' The Init order differs from the construction order. For example, Einlagerungen is
            ' initialised before LagerReinigungen, and LagerBelueftungen before LagerBehandlungen,
            ' so changes to one list need not match the other.
            If LagerStandorte.Init = False Then Return False
            If LagerZellen.Init = False Then Return False
            ' Usages must load before LagerVorfaelle and LagerSchaedlinge, whose ElementIsCreated
            ' adds each action to its usage's LagerAktionsListe.
            If Lagernutzungen.Init() = False Then Return False
            If Einlagerungen.Init() = False Then Return False
            If LagerReinigungen.Init = False Then Return False
            If LagerKontrollen.Init = False Then Return False
            If LagerBelueftungen.Init = False Then Return False
            If LagerBehandlungen.Init = False Then Return False
            If LagerVorfaelle.Init = False Then Return False
            If LagerSchaedlinge.Init = False Then Return False
            If Umlagerungen.Init = False Then Return False
            If Auslagerungen.Init = False Then Return False
            ' True only when all twelve Init calls returned True. After an early False, the sets
            ' later in the order stay constructed but are not initialised.
            Return True
        End Function
    End Class
End Namespace
