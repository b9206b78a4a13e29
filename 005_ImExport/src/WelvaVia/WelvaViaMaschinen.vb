' Offers a fixed catalogue of machine templates and turns the ones the user ticks into saved
' master-data machines. The constructor fills MaschinenListe through Add. Add reads the current
' master-data machine list at that moment, so templates whose Guid already exists are marked as
' not allowed. ShowAnlegen then opens the dialog bound to this list. If the dialog confirms, it
' saves one new machine per ticked template.
Imports Datenmodel
Imports Datenmodel.Stuff.KeyFunktionen

Namespace WelvaVia

    Public Class WelvaViaMaschinen
        Inherits ViewModelMaster

        Public Property MaschinenListe As New List(Of Maschine)

        Public Sub New()

            Add(1001, "Ladurner Krümler Modell 7 (zweiseitig)")
            Add(1002, "Spedo-Scheibenegge (einseitig)")
            Add(1003, "Spedo-Scheibenegge (zweiseitig)")
            Add(1004, "Spedo Krümler")
            Add(1005, "Flachschar")
            Add(1006, "Flachschar mit Unkrautrotor")
            Add(1007, "Greenmaster (einseitig)")
            Add(1008, "Greenmaster (zweiseitig)")
            Add(1009, "Tournesol (Fa. Pellenc)")
            Add(1010, "Tournesol (Fa. Pellenc)")
            Add(1011, "ALM Unterstockpflegegerät (zweiseitig)")
            Add(1012, "AEDES BioSystem (einseitig)")
            Add(1013, "AEDES BioSystem (zweiseitig)")
            Add(1014, "Fadenmulcher")
            Add(1015, "Lappenmulcher")
            Add(1016, "Sichelmulcher")

        End Sub

        Public Sub ShowAnlegen()
            Dim win As New fwpWelvaviaMaschinen
            win.DataContext = Me
            win.Owner = DModell.MainWindow
            ' ShowDialog returns a nullable Boolean, so only an explicit True result creates
            ' machines.
            If win.ShowDialog Then
                For Each vorlage In Me.MaschinenListe
                    ' For templates that already exist, Anlegen is Nothing, which the If treats as
                    ' False. This means only entries the user set to True are created.
                    If vorlage.Anlegen Then
                        Dim M As New GrundDaten.Maschinen.Maschine(DModell.Grunddaten.Maschinen)
                        M.CreateNewId()
                        ' Assigning Id after CreateNewId replaces the generated id with the
                        ' template's Guid. Without this, Add could not recognise the machine as
                        ' existing on a later run.
                        M.Id = vorlage.Id
                        M.Name = vorlage.Name
                        M.Beschreibung = "Vorlage FÖKO"
                        M.Abrechnungsmodus = DModell.Stammdaten.Abrechnungsmodus.GetElement(1)
                        M.MaschinenTyp = DModell.Stammdaten.MaschinenTyp.GetElement(10)
                        M.Speichern(True, True, Nothing)
                    End If
                Next
            End If
        End Sub


        Public Sub Add(Id As Integer, Name As String)
            Dim neueMaschine As New Maschine(Id, Name)
            ' Erlauben is False exactly when the master data already holds a machine with this
            ' template's Guid.
            neueMaschine.Erlauben = Not DModell.Grunddaten.Maschinen.MaschinenListe.ContainsKey(neueMaschine.Id)
            If Not neueMaschine.Erlauben Then
                neueMaschine.Anlegen = Nothing
            Else
                neueMaschine.Anlegen = False
            End If
            Me.MaschinenListe.Add(neueMaschine)
        End Sub

        Public Class Maschine

            Public Sub New(ID As Integer, ByVal Name As String)
                ' GetUUIDfromValue returns a nullable result, so .Value throws if it yields
                ' Nothing for this number.
                Me.Id = GetUUIDfromValue(UUIDArt.Maschine, ID, Nothing).Value
                Me.Name = Name
            End Sub

            Public Property Id As Guid
            Public Property Name As String
            Public Property Anlegen As Boolean?
            Public Property Beschreibung As String
            Public Property Erlauben As Boolean

        End Class

    End Class

End Namespace
