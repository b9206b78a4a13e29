' A view model for one device that wraps a `Device` and its `DeviceConfiguration` and shows the
' configuration's maximum pressure in two units. Setting `SectionCount` rebuilds the list of named
' sections. The `IDataErrorInfo` indexer checks the section count and the pressure, and records
' each result in the private flags that `DatenOK` combines. Nested classes hold nozzle assignments
' per section, where each assignment looks up its colour and name from a shared nozzle list, and
' they also hold configuration models and the maker's service data.
Imports System.Collections.ObjectModel
Imports System.Windows.Controls.Primitives
Imports System.Windows.Data
Imports FluentFTP
Imports Inovel.SprayTools.Web.Model
Imports Renci.SshNet
Imports System.ComponentModel

Namespace TorveTra
Public Class VmSpruehGeraet
    Inherits ViewModelMaster
    Implements IDataErrorInfo

    Sub New()

    End Sub

    ''' <summary>
    ''' `MemberwiseClone` makes a shallow copy, so the clone shares `Daten`, `GeraeteConfig` and
    ''' every list and collection with the original.
    ''' </summary>
    Public Function Clone() As VmSpruehGeraet
        Return Me.MemberwiseClone
    End Function
    Public Property HerstellerListe As ObservableCollection(Of ASSWControls.ListItem)

    Public Property Daten As Device
    Public Property GeraeteConfig As DeviceConfiguration
    Public Property SpruehProgramme As New List(Of VmSpruehProgramm)
    Public Property DuesenConfigurations As New List(Of NozzleConfiguration)

    Public Property HatPFZuordnung As Boolean

    Public Property SecitionNames As New ObservableCollection(Of SectionName)
    Public Property SectionCofiged As Boolean

    Private _SectionCount As Integer

    ''' <summary>
    ''' Each set clears `SecitionNames` and refills it: first the left sections, then one middle
    ''' section if the count is odd, then the right sections, with IDs counted from 0. For 6: links
    ''' unten 0, links mitte 1, links oben 2, rechts oben 3, rechts mitte 4, rechts unten 5. For 5
    ''' the left and right sides get two each, with mitte 2 between them.
    ''' </summary>
    Public Property SectionCount As Integer
        Get
            Return _SectionCount
        End Get
        Set(value As Integer)
            _SectionCount = value
            OnPropertyChanged("SectionCount")
            SecitionNames.Clear()
            Dim bOdd As Boolean
            If _SectionCount Mod 2 = 1 Then
                bOdd = True
            End If
            Dim iArms = _SectionCount \ 2
            Dim firstID As Integer
            Dim Name As String
            ' When there is only one section per side, i = 1 matches the first branch, so a count
            ' of 2 yields only "links unten" and "rechts oben".
            For i = 1 To iArms
                If i = 1 Then
                    Name = "links unten"
                ElseIf i = iArms Then
                    Name = "links oben"
                Else
                    ' Middle sections are numbered only when a side has more than three sections.
                    ' For a count of 10 this gives links mitte (1) to (3).
                    If iArms > 3 Then
                        Name = $"links mitte ({i - 1})"
                    Else
                        Name = $"links mitte"
                    End If
                End If
                ' `SectionName.ID` is a String, so the counter is stored as its text, for example
                ' "0".
                SecitionNames.Add(New SectionName With {.Name = Name, .ID = firstID})
                firstID += 1
            Next
            If bOdd Then
                SecitionNames.Add(New SectionName With {.Name = "mitte", .ID = firstID})
                firstID += 1
            End If
            For i = 1 To iArms
                If i = 1 Then
                    Name = "rechts oben"
                ElseIf i = iArms Then
                    Name = "rechts unten"
                Else
                    If iArms > 3 Then
                        Name = $"rechts mitte({i - 1})"
                    Else
                        Name = $"rechts mitte"
                    End If
                End If
                SecitionNames.Add(New SectionName With {.Name = Name, .ID = firstID})
                firstID += 1
            Next
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes go straight through to `GeraeteConfig`, so `GeraeteConfig` must be set
    ''' before this property or `MaxDruckBar` is used.
    ''' </summary>
    Public Property MaxDruck As Integer
        Get
            Return GeraeteConfig.MaxPressure
        End Get
        Set(value As Integer)
            GeraeteConfig.MaxPressure = value
            OnPropertyChanged("MaxDruck")
        End Set
    End Property
    ''' <summary>
    ''' The stored value is 1000 times the shown value: 25000 reads as 25.0, and setting 2.5 stores
    ''' 2500. The product is converted to Integer, so 12.3456 is stored as 12346.
    ''' </summary>
    Public Property MaxDruckBar As Double
        Get
            Return MaxDruck / 1000
        End Get
        Set(value As Double)
            MaxDruck = value * 1000
        End Set
    End Property

    Public Property SymetrischeBestückung As Boolean


    ''' <summary>
    ''' Only "SectionCount" and "MaxDruck" are checked; any other column returns an empty message
    ''' and leaves the flags as they are. Each check sets its flag as a side effect and then raises
    ''' a change for `DatenOK`.
    ''' </summary>
    Default Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
        Get
            Dim r As String = ""
            Select Case columnName
                Case "SectionCount"
                    ' The checks run in order: zero, then above 14, then odd. A count of 15
                    ' therefore reports "too large" and not "odd".
                    If SectionCount = 0 Then
                        bSection = False
                        r = "Bitte Anzahl eintragen"
                    ElseIf SectionCount > 14 Then
                        bSection = False
                        r = "Anzahl zu groß (max 14)"
                    ElseIf SectionCount Mod 2 = 1 Then
                        bSection = False
                        r = "Nur gerade Zahlen erlaubt"
                    Else
                        bSection = True
                    End If
                Case "MaxDruck"
                    If MaxDruck = 0 Then
                        bDruck = False
                        r = "Bitte maximalen Druck angeben!"
                    ElseIf MaxDruckBar > 60 Then
                        r = "Druck zu groß!"
                        bDruck = False
                    Else
                        bDruck = True
                    End If
            End Select
            OnPropertyChanged("DatenOK")
            Return r
        End Get
    End Property

    Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
        Get
            Return ""
        End Get
    End Property
    ''' <summary>
    ''' Both flags start False, so `DatenOK` stays False until the binding has queried both columns
    ''' with valid values.
    ''' </summary>
    Dim bSection, bDruck As Boolean
    Public ReadOnly Property DatenOK As Boolean
        Get
            Return bSection And bDruck
        End Get
    End Property
    Public Class Section
        Public ReadOnly Property Instanz As Section
            Get
                Return Me
            End Get
        End Property

        Public Property Symetrisch As Boolean
        Public Property Name As String

        Public Property ID As Integer

        Public Property Nozzles As New ObservableCollection(Of DüsenConfig)

        Public Property SycnSection As Section
        ''' <summary>
        ''' The user confirms first. The nozzle with the given ID is then removed; if none matches,
        ''' `Remove` receives Nothing and the collection is unchanged.
        ''' </summary>
        Public Sub OnNozzleDelete(ID As Guid)
            Dim Res = MsgBox("Soll diese Düse gelöscht werden?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "ProFlura")
            If Res = MsgBoxResult.Yes Then
                Dim C = Nozzles.FirstOrDefault(Function(N) N.ID = ID)
                Nozzles.Remove(C)
            End If
        End Sub

    End Class
    Public Class SectionName
        Public Property Name As String
        Public Property ID As String
    End Class
    Public Class DüsenConfig
        Implements INotifyPropertyChanged
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Private Sub OnPropertyChanged(value As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(value))
        End Sub
        Public Property Nozzles As List(Of Nozzle)
        Public Property NozzlesView As ListCollectionView
        Public Function Clone() As DüsenConfig
            Return Me.MemberwiseClone
        End Function
        Public ReadOnly Property Background As String
            Get
                Try
                    ' If `ID` matches no nozzle, `FirstOrDefault` returns Nothing and reading
                    ' `ColorCode` throws, which is caught and gives "". The same happens when
                    ' `Nozzles` is Nothing.
                    Return Nozzles.FirstOrDefault(Function(N) N.Id = ID).ColorCode
                Catch ex As Exception
                    Return ""
                End Try
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Try
                    ' `First` throws when nothing matches, and a Nothing `ID` never matches, so
                    ' these cases fall to the Catch and return "".
                    Return Nozzles.First(Function(N) N.Id = ID).Name
                Catch ex As Exception
                    Return ""
                End Try
            End Get
        End Property
        ''' <summary>
        ''' `Background` and `Name` are derived from `ID`, so a change of `ID` raises change notices
        ''' for both.
        ''' </summary>
        Public Property ID As Guid?
            Get
                Return _ID
            End Get
            Set(value As Guid?)
                _ID = value
                OnPropertyChanged("Background")
                OnPropertyChanged("Name")
            End Set
        End Property

        Public Property Anzahl As Integer
            Get
                Return _Anzahl
            End Get
            Set(value As Integer)
                _Anzahl = value
                OnPropertyChanged("Anzahl")
            End Set
        End Property

        Private _ID As Guid?
        Private _Anzahl As Integer

    End Class
    Public Class HerstellerTyp
        Public Property FirmaName As String
        Public Property ServiceEmail As String
        Public Property ServiceTelefon As String
        Public Property ServiceAnmerkung As String
    End Class
    Public Class ConfigurationsModell
        ''' <summary>
        ''' New configurations start as symmetric.
        ''' </summary>
        Public Property Symetrisch As Boolean = True
        Public Property ID As Guid?
        Public Property Name As String

        Public Property DeviceID As Guid
        Public Property Sections As New ObservableCollection(Of Section)

    End Class
    Public Property Hersteller As HerstellerTyp
    ''' <summary>
    ''' This collection is created with the instance, so it is never Nothing after construction
    ''' unless it is replaced.
    ''' </summary>
    Public Property Configs As New ObservableCollection(Of ConfigurationsModell)

End Class
End Namespace
