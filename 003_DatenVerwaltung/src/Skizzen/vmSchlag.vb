' Wraps one field for a sketch-assignment screen, showing whether it carries a sketch and raising
' HatSkizze, Skizze and Hintergrund notifications whenever a sketch is set or removed. Assigning
' Schlag builds VmSatz wrappers and a ListCollectionView when the field has sets, so Schlag must
' be assigned before any other member is read. Removals record the field in the parent's
' ChangeLog, drops are handed to the parent, and selecting a set raises SatzChanged.
Imports System.Windows
Imports System.Windows.Data

Namespace Skizzen
Public Class vmSchlag
    Inherits ViewModellMaster

    Dim _Schlag As Datenmodel.GrundDaten.Schlaege.Schlag

    ''' <summary>
    ''' Raised by the AktuellerSatz setter with the selected set's Satz, or with Nothing when the
    ''' selection is cleared.
    ''' </summary>
    Event SatzChanged(value As Datenmodel.GrundDaten.Saetze.Satz, VmSchlag As vmSchlag)
    Dim Parent As vmSkizzenZuordnen

    Public Sub New(P As vmSkizzenZuordnen)
        MyBase.New
        Parent = P
    End Sub

    Public Property Schlag As Datenmodel.GrundDaten.Schlaege.Schlag
        Get
            Return _Schlag
        End Get
        Set(value As Datenmodel.GrundDaten.Schlaege.Schlag)
            ' ShowSatz reads the new value, so _Schlag must be stored first; for fields without
            ' sets SatzView stays Nothing, which SetSatz1Aktiv checks.
            _Schlag = value
            If ShowSatz Then
                For Each S In value.SatzListe
                    SatzListe.Add(New VmSatz() With {.Satz = S, .Parent = Me})
                Next
                SatzView = New ListCollectionView(SatzListe)
            End If
        End Set
    End Property
    Public ReadOnly Property HatSkizze As Boolean
        Get
            Return Not Schlag.GeoDaten Is Nothing
        End Get
    End Property
    Sub OnSchlagSkizzeRemove()
        If Prüfen.Rückfrage(Schlag, "") Then
            ' The Contains check keeps each field in the ChangeLog at most once, however many
            ' removals happen.
            If Not Parent.ChangeLog.Contains(Schlag) Then
                Parent.ChangeLog.Add(Schlag)
            End If
            Schlag.GeoDaten = Nothing
            OnPropertyChanged("HatSkizze")
            OnPropertyChanged("Skizze")
            OnPropertyChanged("Hintergrund")
        End If
    End Sub
    Sub OnSatzSkizzeRemove()
        ' Removes only the sketch of the selected set, so AktuellerSatz is expected to be set
        ' here.
        If Prüfen.Rückfrage(AktuellerSatz.Satz, "Skizze löschen") Then
            If Not Parent.ChangeLog.Contains(Schlag) Then
                Parent.ChangeLog.Add(Schlag)
            End If
            AktuellerSatz.Skizze = Nothing
            OnPropertyChanged("HatSkizze")
            OnPropertyChanged("Skizze")
            OnPropertyChanged("Hintergrund")
        End If
    End Sub
    ''' <summary>
    ''' A sketch dropped on one of the field's sets is attached to that set.
    ''' </summary>
    Sub OnSatzSkizzeDrop(Satz As VmSatz, Skizze As Datenmodel.GrundDaten.GeoDaten.GeoData)
        ' The drop target is selected before the parent is called, so SatzChanged fires for that
        ' set first.
        AktuellerSatz = Satz
        Parent.OnAttachDragDrop(Me, Skizze, Satz)
        OnPropertyChanged("AktuellerSatz")
    End Sub
    Sub SetSatz1Aktiv()
        ' Picks the first set in the view's order; without a view or sets, the previous selection
        ' stays but the notification is still raised.
        If Not SatzView Is Nothing AndAlso SatzView.Count > 0 Then
            AktuellerSatz = SatzView(0)
        End If
        OnPropertyChanged("AktuellerSatz")
    End Sub
    Sub SetSatzInaktiv()
        AktuellerSatz = Nothing
        OnPropertyChanged("AktuellerSatz")
    End Sub
    Public Property SatzListe As New List(Of VmSatz)
    Public Property Skizze As Datenmodel.GrundDaten.GeoDaten.GeoData
        Get
            Return Schlag.GeoDaten
        End Get
        Set(value As Datenmodel.GrundDaten.GeoDaten.GeoData)
            ' With partial-field sketches on and sets present, the sketch goes to the selected set
            ' and is dropped if none is selected; otherwise it replaces the field's sketch.
            If TeilschlagSkizzen AndAlso Not Schlag.SatzListe Is Nothing AndAlso Schlag.SatzListe.Count > 0 Then
                If Not AktuellerSatz Is Nothing Then
                    AktuellerSatz.Skizze = value
                End If
            Else
                    Schlag.GeoDaten = value
            End If
            OnPropertyChanged("HatSkizze")
            OnPropertyChanged("Skizze")
            OnPropertyChanged("Hintergrund")
        End Set
    End Property
    ''' <summary>
    ''' Writes the field sketch directly, bypassing the set routing of the Skizze setter.
    ''' </summary>
    Sub SetSchlagSkizze(value As Datenmodel.GrundDaten.GeoDaten.GeoData)
        Schlag.GeoDaten = value
        OnPropertyChanged("HatSkizze")
        OnPropertyChanged("Skizze")
        OnPropertyChanged("Hintergrund")
    End Sub
    Public ReadOnly Property Hintergrund As Media.Color
        Get
            ' Transparent marks fields without a field-level sketch.
            If Schlag.GeoDaten Is Nothing Then Return Media.Colors.Transparent
            If TeilschlagSkizzen Then
                Return Media.Colors.LightSeaGreen
            Else
                    Return Media.Colors.LightSeaGreen
            End If
        End Get
    End Property
    Public ReadOnly Property ShowSatz As Boolean
        Get
            ' True only when the field uses set cultivation and has at least one set.
            Return Schlag.Satzanbau AndAlso Not Schlag.SatzListe Is Nothing AndAlso Schlag.SatzListe.Count > 0
        End Get
    End Property

    Public Property TeilschlagSkizzen() As Boolean
        Get
            ' The stored flag counts only when ShowSatz holds, e.g. true on a field with no sets
            ' still reads false.
            Return Schlag.TeilschlagSkizzen AndAlso ShowSatz
        End Get
        Set(value As Boolean)
            Schlag.TeilschlagSkizzen = value
            OnPropertyChanged("Hintergrund")
        End Set
    End Property
    Public Property AktuellerSatz As VmSatz
        Get
            Return _AktuellerSatz
        End Get
        Set(value As VmSatz)
            _AktuellerSatz = value
            If Not _AktuellerSatz Is Nothing Then
                RaiseEvent SatzChanged(value.Satz, Me)
            Else
                RaiseEvent SatzChanged(Nothing, Me)
            End If
        End Set
    End Property
    Dim _AktuellerSatz As VmSatz
    Public Property SatzView As ListCollectionView
End Class
End Namespace
