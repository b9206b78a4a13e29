Imports System.Collections.ObjectModel
Imports Inovel.SprayTools.Web.Model

Namespace TorveTra
    ''' <summary>
    ''' A plot of the current year as the sprayer cloud dialogs show it. SmartKey is the working copy
    ''' of the stored key (Daten.SmartKey), taken when Daten is set.
    ''' </summary>
    Public Class VmSchlagPF
        Private Parent As VmAnlagendaten

        Public Sub New(p As VmAnlagendaten)
            Parent = p
        End Sub

        Private _Daten As Datenmodel.GrundDaten.Schlaege.Schlag
        Public Property Daten As Datenmodel.GrundDaten.Schlaege.Schlag
            Get
                Return _Daten
            End Get
            Set(value As Datenmodel.GrundDaten.Schlaege.Schlag)
                _Daten = value
                SmartKey = value?.SmartKey
            End Set
        End Property

        Public Property SatzListe As New ObservableCollection(Of VmSatzPF)
        Public Property SmartKey As Guid?
        ''' <summary>True while a stored key has no field of that id in the cloud.</summary>
        Public Property Unbekannt As Boolean

        Public ReadOnly Property HasSmartID As Boolean
            Get
                Return SmartKey.HasValue
            End Get
        End Property
    End Class

    ''' <summary>A planting of a plot; SmartKey is the working copy of Daten.SmartKey.</summary>
    Public Class VmSatzPF
        Private _Daten As Datenmodel.GrundDaten.Saetze.Satz
        Public Property Daten As Datenmodel.GrundDaten.Saetze.Satz
            Get
                Return _Daten
            End Get
            Set(value As Datenmodel.GrundDaten.Saetze.Satz)
                _Daten = value
                SmartKey = value?.SmartKey
            End Set
        End Property

        Public Property SmartKey As Guid?

        Public Function Clone() As VmSatzPF
            Return DirectCast(MemberwiseClone(), VmSatzPF)
        End Function
    End Class

    ''' <summary>A field of the sprayer cloud with its varieties; PFerkannt when a local plot carries its id.</summary>
    Public Class VmSmSpField
        Public Property Daten As Field
        Public Property ProFluraID As Guid?
        Public Property PFerkannt As Boolean
        Public Property Sorten As New ObservableCollection(Of VmSmSpSatz)

        Public Function Clone() As VmSmSpField
            Return DirectCast(MemberwiseClone(), VmSmSpField)
        End Function
    End Class

    ''' <summary>A variety of a cloud field; PFerkannt when a local planting carries its id.</summary>
    Public Class VmSmSpSatz
        Public Property Daten As Variety
        Public Property PFerkannt As Boolean

        Public Function Clone() As VmSmSpSatz
            Return DirectCast(MemberwiseClone(), VmSmSpSatz)
        End Function
    End Class

    ''' <summary>An operator of the sprayer cloud.</summary>
    Public Class VmSmSpMitarbeiter
        Public Property Daten As ModelOperator
    End Class

    ''' <summary>A spray program of a device; PFDaten is the local program of the same id.</summary>
    Public Class VmSpruehProgramm
        Public Property Daten As SprayProgram
        Public Property HatPFZuordnung As Boolean
        Public Property PFDaten As Datenmodel.GrundDaten.SpruehProgramme.SpruehProgramm
    End Class
End Namespace
