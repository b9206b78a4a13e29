Imports System.Windows.Data
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.SchlagFlurstueckeZuOrdnungen

''' <summary>
''' Chooses the parcel of one parcel assignment of a field and its area (fwpFlurstückSchlagWahl).
''' </summary>
Public Class VMFlurstückwahl
    Inherits ViewModellMaster

    Public Property Zuordnung As SchlagFlurstueckZuordnung
    Public Property Schlag As Schlaege.Schlag
    Public Property FlurstückView As New ListCollectionView(DModell.Grunddaten.Flurstuecke.FlurstuecksListe.DataCollection) With {
        .Filter = Function(F) CType(F, Flurstuecke.Flurstueck).Anzeigen}

    Public Property Flurstück As Flurstuecke.Flurstueck
        Get
            Return Zuordnung.Flurstueck
        End Get
        Set(value As Flurstuecke.Flurstueck)
            Zuordnung.Flurstueck = value
            OnPropertyChanged(NameOf(Flurstück))
        End Set
    End Property

    Public Property Flaeche As Double
        Get
            Return Zuordnung.Flaeche
        End Get
        Set(value As Double)
            Zuordnung.Flaeche = value
            OnPropertyChanged(NameOf(Flaeche))
        End Set
    End Property

    ''' <summary>
    ''' Takes the part of the parcel's usable area that no other field of the same harvest year
    ''' uses yet.
    ''' </summary>
    Public Sub OnFlächeÜbernehmen()
        If Flurstück Is Nothing Then Exit Sub
        Dim Belegt = DModell.Grunddaten.SchlagFlurstueckZuordnung.ZuordnungsListe.Values.
            Where(Function(Z) Z.Flurstueck Is Flurstück AndAlso Not Z.geloescht AndAlso Z.Schlag IsNot Nothing _
                  AndAlso Not Object.Equals(Z.Schlag.Id, Schlag.Id) AndAlso Z.Schlag.Erntejahr = Schlag.Erntejahr).
            Sum(Function(Z) Z.Flaeche)
        Flaeche = Math.Max(0, Math.Round(Flurstück.NutzFlaeche - Belegt, 4))
    End Sub
End Class
