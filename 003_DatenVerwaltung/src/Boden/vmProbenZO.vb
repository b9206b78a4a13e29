' Drives the assignment of soil samples to one field (Schlag). The assignment wrappers sit in an
' observable collection shown through a filtered view that hides entries whose Anzeigen flag is
' off. Bewerten counts the visible entries to toggle the class dropdown and the per-entry sliders,
' recomputes the field's values and re-announces the derived properties. The public Verändert flag
' records that something was changed through this view model.
Imports System.Windows.Data
Imports Datenmodel

Namespace Boden
Public Class vmProbenZO
    Inherits ViewModellMaster

    Public Property Schlag As GrundDaten.Schlaege.Schlag
    Public Verändert As Boolean


    Private WithEvents _Zuordnungen As New ObjectModel.ObservableCollection(Of vmZuodrnung)


    Private BUFilter As New ProbenFilter

    Public Sub New()
        ZuordnungsView = New ListCollectionView(Zuordnungen)
        FiltereProben()
    End Sub

    Public Property Zuordnungen As ObjectModel.ObservableCollection(Of vmZuodrnung)
        Get
            Return _Zuordnungen
        End Get
        Set(value As ObjectModel.ObservableCollection(Of vmZuodrnung))
            _Zuordnungen = value
            ' A ListCollectionView is bound to one collection, so a replaced collection needs a
            ' new view, a re-installed filter and a notification.
            ZuordnungsView = New ListCollectionView(_Zuordnungen)
            FiltereProben()
            OnPropertyChanged("ZuordnungsView")
        End Set
    End Property

    ''' <summary>
    ''' Die Substanz die das Filtern übernimmt
    ''' </summary>
    Private Class ProbenFilter

        Public Function Filter(item As Object) As Boolean
            Dim WS As vmZuodrnung

            WS = TryCast(item, vmZuodrnung)

            If WS IsNot Nothing Then

                ' Only assignments whose Zuodrnung has Anzeigen set are visible; any other item is
                ' hidden.
                Return WS.Zuodrnung.Anzeigen

            End If

            Return False
        End Function
    End Class


    Public Property ZuordnungsView As ListCollectionView

    Public ReadOnly Property SchlagBU() As GrundDaten.Schlaege.Schlag.BUWert
        Get
            ' Each read reloads the field's values and raises a notification, so every binding
            ' read has side effects.
            Schlag.ReloadBUWert()
            OnPropertyChanged("BUwerte")
            Return Schlag.BUwerte
        End Get
    End Property

    Friend Sub FiltereProben()
        ZuordnungsView.Filter = New Predicate(Of Object)(AddressOf BUFilter.Filter)

    End Sub

    Public Property AktuelleZuordnung As vmZuodrnung

    Friend Sub Bewerten()

        ' Enumerating the view yields only filtered items. With two visible assignments, for
        ' example, Ze is 2, so the dropdown and all sliders are shown; one or none hides them.
        Dim Ze = (From B In CType(ZuordnungsView, IEnumerable) Let C As vmZuodrnung = B Where C.Zuodrnung.Anzeigen).Count

        If Ze > 1 Then
            ZeigeKlassenDropdown = True

            For Each X In _Zuordnungen
                X.ZeigeSlider = True
            Next
        Else
            ZeigeKlassenDropdown = False
            For Each X In _Zuordnungen
                X.ZeigeSlider = False
            Next
        End If
        ' The field's values are recomputed after the visibility change. The class properties are
        ' re-announced because their getters read from Schlag.
        Schlag.OnResetBU()
        OnPropertyChanged("SchlagBU")
        Verändert = True

        OnPropertyChanged("ZeigeKlassenDropdown")

        OnPropertyChanged("PKlasse")
        OnPropertyChanged("KKlasse")
        OnPropertyChanged("MgKlasse")
    End Sub

    Public Property KKlasse As Stammdaten.BodenProbeFarben.BodenProbeFrabe
        Get
            Return Schlag.KKlasse


        End Get
        Set(value As Stammdaten.BodenProbeFarben.BodenProbeFrabe)
            ' Class setters write straight through to Schlag and only flag the change.
            Schlag.KKlasse = value
            Verändert = True
        End Set
    End Property

    Public Property MgKlasse As Stammdaten.BodenProbeFarben.BodenProbeFrabe
        Get
            Return Schlag.MgKlasse
        End Get
        Set(value As Stammdaten.BodenProbeFarben.BodenProbeFrabe)
            Schlag.MgKlasse = value
            Verändert = True
        End Set
    End Property

    Public Property PKlasse As Stammdaten.BodenProbeFarben.BodenProbeFrabe
        Get
            Return Schlag.PKlasse
        End Get
        Set(value As Stammdaten.BodenProbeFarben.BodenProbeFrabe)
            Schlag.PKlasse = value
            Verändert = True
        End Set
    End Property


    Public Property ZeigeKlassenDropdown As Boolean
End Class
End Namespace
