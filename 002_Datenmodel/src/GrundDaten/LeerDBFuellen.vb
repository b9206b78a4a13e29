' Seeds an empty database with base data. The constructor captures the Grunddaten, Stammdaten and
' Betriebsmittel models of the shared Daten instance. Anlegen then runs a fixed chain of seeding
' steps and stores two settings records, the data version and the program version. Queries collect
' in the shared Querys list and go to the database in one call only when Anlegen's flag asks for
' it. ErtragUpdate and KontrollInsert rerun single steps for existing data.
Imports System.Configuration
Imports System.Data.OleDb
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Datenbank
Imports Datenmodel.GrundDaten
Imports Datenmodel.Kalender
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stuff
Imports Datenmodel.Wirtschaftsdünger

Namespace GrundDaten
    Partial Public Class LeerDBFuellen

#Region "Fields"

        Private GDaten As Grunddaten

        Private SDaten As Stammdaten.Stammdaten

        Private BDaten As Betriebsmittel.Betriebsmittel

        ''' <summary>
        ''' The shared Daten singleton. The constructor reads GDaten, SDaten and BDaten from it
        ''' once, so they are the models present at construction time.
        ''' </summary>
        Private DModell As Daten = Daten.Instance

        ''' <summary>
        ''' Set by each Anlegen call. It decides whether the collected Querys are executed at the
        ''' end.
        ''' </summary>
        Private speichern As Boolean

        ''' <summary>
        ''' Collects queries across the seeding steps so Anlegen can execute them together in one
        ''' batch.
        ''' </summary>
        Private Querys As New List(Of Query)

        Private ValnoniaKult As ValnoniaMapping

        ''' <summary>
        ''' Set to True only by ErtragUpdate, before it reruns KulturenEintragn.
        ''' </summary>
        Private UpdateErtrag As Boolean = False

        Private IDListe As New List(Of Integer) From {
            67,
            103,
            110,
            353,
            354,
            355
        }

        ''' <summary>
        ''' Sorten mit HasTP
        ''' </summary>
        ''' <remarks></remarks>
        Private GetriedeIDListe As New List(Of Integer) From {
            1,
            3,
            5,
            7,
            9,
            11,
            13,
            15,
            17,
            19,
            21,
            220,
            224,
            226,
            228,
            230,
            232
        }

#End Region ' Fields

#Region "Constructors"

        Public Sub New()
            GDaten = DModell.Grunddaten
            SDaten = DModell.Stammdaten
            BDaten = DModell.Betriebsmittel
        End Sub

#End Region ' Constructors

#Region "Methods"

        Public Sub Anlegen(speichern As Boolean)
            Me.speichern = speichern
            ' Start time for the two debug timings written at the end of Anlegen.
            Dim Start = Now
            KulturGruppen()
            KulturenEintragn()
            Arbeitsgänge()
            ZwichenFrüchte()
            Sorten()
            ObstUnterlagen()
            SortenKlone()
            Mineraldünger()
            WDung()
            BUStufen()
            MaschinenKombi()
            StandardWerte()
            KontrollenAnlegen()
            VerpackungenAnlegen()
            ' The setting with key value 1 holds PostDatenUpdate.Version. An existing record is
            ' reused, otherwise a new one is created.
            Dim ID = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Setting, 1).Value
            Dim Setting As Settings.Setting
            If DModell.Grunddaten.Settings.SettingsListe.ContainsKey(ID) Then
                Setting = DModell.Grunddaten.Settings(ID)
            Else
                Setting = New Settings.Setting(DModell.Grunddaten.Settings)
                Setting.CreateNewId()
                ' Assigned after CreateNewId so the fixed key replaces the generated id.
                Setting.Id = ID

            End If
            Setting.Wert = PostDatenUpdate.Version
            Querys.AddRange(
                Setting.Speichern(False, True))

            ' Key value 999 holds the program version, following the same reuse-or-create pattern.
            Dim Key2 = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Setting, 999).Value

            Dim Setting2 As Settings.Setting

            If DModell.Grunddaten.Settings.SettingsListe.ContainsKey(Key2) Then
                Setting2 = DModell.Grunddaten.Settings(Key2)

            Else
                Setting2 = New Settings.Setting(DModell.Grunddaten.Settings)
                Setting2.CreateNewId()
                Setting2.Id = Key2

            End If


            Setting2.Wert = DModell.ProgammVersion
            Querys.AddRange(
                Setting2.Speichern(False, True))

            ' This first timing covers only building the data. The second also includes executing
            ' the queries.
            Dim Diff = Now - Start
            System.Diagnostics.Debug.WriteLine("Anlegen " & Diff.TotalMilliseconds & " msec")
            ' Without the speichern flag, the queries are built but never sent.
            If speichern Then Daten.Instance.Query(Querys, True)
            Diff = Now - Start
            System.Diagnostics.Debug.WriteLine("speichern " & Diff.TotalMilliseconds & " msec")
        End Sub

        Friend Sub ErtragUpdate()
            ' Looks up one culture by a fixed Guid. If its Ertrag is 0, the culture entries are
            ' rerun in yield-update mode.
            Dim Kultur = CType(GDaten.Kulturen(Guid.Parse("AAAAAAAA-AAAA-AAAA-0007-000000000001")), Kulturen.Kultur)
            If Kultur Is Nothing Then Exit Sub
            If Kultur.Ertrag = 0 Then
                UpdateErtrag = True
                KulturenEintragn()
            End If
        End Sub

        Friend Sub KontrollInsert()
            ' Runs only below 100 control entries, so 99 rebuilds them and 100 does nothing. The
            ' inserts are executed directly, independent of the speichern flag.
            If GDaten.KontrollWerte.KontrollListe.Count < 100 Then
                KontrollenAnlegen()
                Dim Liste As New List(Of Datenbank.Query)
                For Each Kontrolle In GDaten.KontrollWerte.KontrollListe.Values
                    If Kontrolle.Insert Then
                        Liste.Add(Kontrolle.InsertQuery)
                    End If
                Next
                Daten.Instance.Query(Liste, True)

            End If
        End Sub

#End Region ' Methods

    End Class
End Namespace
