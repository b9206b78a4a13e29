Imports System.Windows.Data
Imports Datenmodel.GrundDaten

''' <summary>
''' Edits one variety set of an orchard field (fwpObstSatz).
''' </summary>
Public Class VMSatz
    Inherits ViewModellMaster

    Public Property Daten As Saetze.Satz
    Public Property Schlag As Schlaege.Schlag
    Public Property SortenView As ListCollectionView

    Public Property Flaeche As Double
        Get
            Return Daten.Flaeche
        End Get
        Set(value As Double)
            Daten.Flaeche = value
            OnPropertyChanged(NameOf(Flaeche))
        End Set
    End Property

    ''' <summary>
    ''' Gives the set the part of the field that the field's other sets leave free.
    ''' </summary>
    Public Sub OnFlaecheInsert()
        Dim Belegt As Double = 0
        If Schlag.SatzListe IsNot Nothing Then
            Belegt = Schlag.SatzListe.Where(Function(S) S IsNot Daten AndAlso Not S.geloescht).Sum(Function(S) S.Flaeche)
        End If
        Flaeche = Math.Max(0, Math.Round(Schlag.Flaeche - Belegt, 4))
    End Sub
End Class
