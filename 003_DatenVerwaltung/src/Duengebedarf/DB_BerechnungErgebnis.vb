' Holds one calculation result for a Schlag, optionally with a Satz: nullable N, P, K and Mg
' values that raise change notifications, a list of Detailwert messages and a derived status for
' binding. Details feeds DetailView, whose filter hides entries marked Erledigt, and GesamtStatus
' reads only that filtered view. Setting NMin flips the Erledigt flag of the Nmin detail and
' re-applies the filter, so the view follows it. OnNeuBewerten lets callers announce that
' GesamtStatus should be read again after details change.
Imports System.Windows.Data

Namespace Duengebedarf
Public Class BerechnungErgebnis
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Both constructors attach the filter, so DetailView hides done entries from the start and
    ''' details added later through AddDetail pass the same filter.
    ''' </summary>
    Public Sub New(ByVal Parent As Ergebnis, ByVal Schlag As Datenmodel.GrundDaten.Schlaege.Schlag)
        Me.Parent = Parent
        Me.Schlag = Schlag
        Filtern()
    End Sub

    Public Sub New(ByVal Parent As Ergebnis, ByVal Schlag As Datenmodel.GrundDaten.Schlaege.Schlag, ByVal Satz As Datenmodel.GrundDaten.Saetze.Satz)
        Me.Parent = Parent
        Me.Schlag = Schlag
        Me.Satz = Satz
        Filtern()
    End Sub

    Property Details As New ObjectModel.ObservableCollection(Of Detailwert)
    ''' <summary>
    ''' Declared after Details because initialisers run in declaration order, so the view wraps the
    ''' already created collection. Swapping the two lines would pass Nothing to the view.
    ''' </summary>
    Property DetailView As New ListCollectionView(Details)

    Sub AddDetail(Det As Detailwert)
        Details.Add(Det)
    End Sub

    Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Private Sub OnPropertyChanged(ByVal value As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(value))
    End Sub

    Property Npdf As String
    Property PKpdf As String
    ''' <summary>
    ''' Only raises the change for GesamtStatus. Bound views then read the status again from the
    ''' current filtered details.
    ''' </summary>
    Public Sub OnNeuBewerten()
        OnPropertyChanged("GesamtStatus")
    End Sub
    Private Parent As Ergebnis
    Private _Nmin As Integer?
    Public Property NMin As Integer?
        Get
            Return _Nmin
        End Get
        Set(value As Integer?)
            _Nmin = value
            NminCheck()
        End Set
    End Property

    ''' <summary>
    ''' A non-null, non-zero value marks the first Nmin detail as done, while Nothing or 0 marks it
    ''' open again. For example, NMin = 40 hides that detail and NMin = 0 shows it again.
    ''' Reassigning the filter makes the view check every item again, since changing Erledigt raises
    ''' no change of its own.
    ''' </summary>
    Private Sub NminCheck()
        If _Nmin IsNot Nothing AndAlso Not (_Nmin = 0) Then
            Dim Det = Details.FirstOrDefault(Function(D) D.Kategorie = Detailwert.Kategorien.Nmin)
            If Det IsNot Nothing Then Det.Erledigt = True
            Filtern()
        Else
            Dim Det = Details.FirstOrDefault(Function(D) D.Kategorie = Detailwert.Kategorien.Nmin)
            If Det IsNot Nothing Then Det.Erledigt = False
            Filtern()
        End If
    End Sub
    Private DetFilter As New DetailFilter
    Private Sub Filtern()
        DetailView.Filter = AddressOf DetFilter.Filter
    End Sub

    ''' <summary>
    ''' Returns False for done details so the view drops them, and True for every other detail.
    ''' </summary>
    Public Class DetailFilter
        Public Function Filter(item As Object) As Boolean
            Dim any = TryCast(item, Detailwert)
            If any.Erledigt = True Then
                Return False
            Else
                Return True
            End If
        End Function
    End Class

    Property Schlag As Datenmodel.GrundDaten.Schlaege.Schlag
    Property Satz As Datenmodel.GrundDaten.Saetze.Satz
    Property DübeID As Integer
    Property Datum As Date
    Property Kultur As String
    Property Modell As Integer
    Property ZeilenID As Integer
    Property IstAcker As Boolean
    Private _NBed As Integer?
    Private _PBed As Integer?
    Private _KBed As Integer?
    Private _MgBed As Integer?
    Property NBed As Integer?
        Set(value As Integer?)
            _NBed = value
            OnPropertyChanged("NBed")
        End Set
        Get
            Return _NBed
        End Get
    End Property
    Property PBed As Integer?
        Set(value As Integer?)
            _PBed = value
            OnPropertyChanged("PBed")
        End Set
        Get
            Return _PBed
        End Get
    End Property
    Property KBed As Integer?
        Set(value As Integer?)
            _KBed = value
            OnPropertyChanged("KBed")
        End Set
        Get
            Return _KBed
        End Get
    End Property
    Property MgBed As Integer?
        Set(value As Integer?)
            _MgBed = value
            OnPropertyChanged("MgBed")
        End Set
        Get
            Return _MgBed
        End Get
    End Property
    ''' <summary>
    ''' Values assigned here are ignored. When RoteZone is set, the need is cut to 80 percent and
    ''' converted back to Integer by rounding to the nearest value: NBed 153 gives 122.4, returned
    ''' as 122. Without RoteZone NBed is returned unchanged, and a missing NBed gives Nothing.
    ''' </summary>
    Public Property NAngepasst As Integer?
        Set(value As Integer?)
            Exit Property
        End Set
        Get
            If Me.NBed IsNot Nothing Then
                If Me.RoteZone = True Then
                    Return NBed * 0.8
                Else
                    Return NBed
                End If
            Else
                Return Nothing
            End If
        End Get
    End Property
    Property NBedRed As Integer?
    Property RoteZone As Boolean
    Property AbfuhrP As Integer?
    Property AbfuhrK As Integer?
    Property AbfuhrMg As Integer?
    Property Nopt As Integer?

    Property DetailsZeigen As Boolean
    ''' <summary>
    ''' True as soon as any detail exists, including details hidden as done.
    ''' </summary>
    ReadOnly Property HatDetails As Boolean
        Get
            If Details.Count = 0 Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property
    ''' <summary>
    ''' Ranks the visible details: -1 when none remain, 2 if any is Fehler or SystemFehler,
    ''' otherwise 1 if any is Hinweis, otherwise 0. For example, one open Hinweis and one done
    ''' Fehler give 1, because the done Fehler is filtered out. DetailTyp is read late-bound through
    ''' Object.
    ''' </summary>
    ReadOnly Property GesamtStatus As Integer
        Get
            If DetailView.Count = 0 Then
                Return -1
            Else
                If DetailView.Cast(Of Object).Where(Function(D) D.DetailTyp = Detailwert.DetailTypen.Fehler Or
                                                                D.DetailTyp = Detailwert.DetailTypen.SystemFehler).Count = 0 Then
                    If DetailView.Cast(Of Object).Where(Function(D) D.DetailTyp = Detailwert.DetailTypen.Hinweis).Count = 0 Then
                        Return 0
                    Else
                        Return 1
                    End If
                Else
                    Return 2
                End If
            End If
        End Get
    End Property


    ''' <summary>
    ''' One message attached to a result, with a category, a severity and an Erledigt flag that the
    ''' parent's view uses to hide it.
    ''' </summary>
    Public Class Detailwert
        Public Enum Kategorien
            Ohne
            Nmin
            Bodenuntersuchung
            Bodenzahl
            Bodenart
            Schlagfolge
            Kultur
            Vorkultur
            Gemarkung
            Ertrag
            Kompost
            Organisch
            OrganischVorjahr
            ZuvielWD
            Systemfehler
            Legumiosenanteil
            FLIK
        End Enum
        Property Parent As BerechnungErgebnis
        Sub New(Parent As BerechnungErgebnis)
            Me.Parent = Parent
        End Sub

        Sub New()

        End Sub

        Property Erledigt As Boolean
        Enum DetailTypen
            Information
            Hinweis
            Fehler
            SystemFehler
        End Enum

        Property DetailTyp As DetailTypen

        Property Info As String
        Property Hinweis As String = ""
        Property Kategorie As Kategorien

        ''' <summary>
        ''' Exposes the severity as its enum number: Information 0, Hinweis 1, Fehler 2,
        ''' SystemFehler 3.
        ''' </summary>
        ReadOnly Property DetailValue As Integer
            Get
                Return DetailTyp
            End Get
        End Property

        ''' <summary>
        ''' Only Nmin, Bodenzahl, Bodenart and Gemarkung count as editable; every other category
        ''' returns False.
        ''' </summary>
        ReadOnly Property IstEditable As Boolean
            Get
                Select Case Kategorie
                    Case Kategorien.Nmin, Kategorien.Bodenzahl, Kategorien.Bodenart, Kategorien.Gemarkung
                        Return True
                    Case Else
                End Select
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Looks up the text by category on the owning result's Ergebnis. Any exception, such as
        ''' one from a detail built without a parent, yields an empty string.
        ''' </summary>
        ReadOnly Property ToolTipText As String
            Get
                Try
                    Return Parent.Parent.ToolTipText(Kategorie)
                Catch ex As Exception
                    Return ""
                End Try

            End Get
        End Property

        ''' <summary>
        ''' Details in category Ohne use their Info text as header, and all others show the enum
        ''' member name.
        ''' </summary>
        ReadOnly Property ToolTipHeader As String
            Get
                If Kategorie = Kategorien.Ohne Then
                    Return Info
                Else
                    Return Kategorie.ToString
                End If
            End Get
        End Property
    End Class


    Property CoRechnungen As New List(Of CoSchlag)


End Class

''' <summary>
''' Pairs a Schlag ID with an optional Satz ID; CoRechnungen collects these pairs for a result.
''' </summary>
Public Class CoSchlag
    Property SchlagID As Integer
    Property SatzID As Integer?
End Class
End Namespace
