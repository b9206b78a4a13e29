Imports Datenmodel.GrundDaten

''' <summary>
''' One row of the bulk field edit. Daten is a clone of the field; every edit through the row
''' properties sets Geaendert, so only changed rows are saved.
''' </summary>
Public Class VmSEditSchlag
    Inherits ViewModellMaster

    Public Sub New(Schlag As Schlaege.Schlag, Parent As VmSchlagSammelEdit)
        Me.Daten = Schlag
        Me.Parent = Parent
    End Sub

    Public ReadOnly Property Daten As Schlaege.Schlag
    Public ReadOnly Property Parent As VmSchlagSammelEdit
    Public Property Geaendert As Boolean

    Private Sub Geändert(Name As String)
        Geaendert = True
        Parent.SpeichernAbfragen = True
        OnPropertyChanged(Name)
    End Sub

    Public Property SchlagNr As Integer
        Get
            Return Daten.SchlagNr
        End Get
        Set(value As Integer)
            Daten.SchlagNr = value
            Geändert(NameOf(SchlagNr))
        End Set
    End Property

    Public Property Name As String
        Get
            Return Daten.Name
        End Get
        Set(value As String)
            Daten.Name = value
            Geändert(NameOf(Name))
        End Set
    End Property

    Public Property Flaeche As Double
        Get
            Return Daten.Flaeche
        End Get
        Set(value As Double)
            Daten.Flaeche = value
            Geändert(NameOf(Flaeche))
        End Set
    End Property

    Public Property FLIK As String
        Get
            Return Daten.FLIK
        End Get
        Set(value As String)
            Daten.FLIK = value
            Geändert(NameOf(FLIK))
        End Set
    End Property
End Class
