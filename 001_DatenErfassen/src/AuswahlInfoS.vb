' Totals the area and number of Schlag records, keeping those with NutzNummer 0 apart from all
' others, and separately totals a selection handed to MultiSchläge. The values sit in plain
' auto-properties, so each method raises OnPropertyChanged by name afterwards to make bound views
' refresh.
Imports System.Collections.ObjectModel
Imports Datenmodel.GrundDaten.Schlaege

Public Class AuswahlInfoS
    Inherits ViewModelMaster

    Public Sub Auswerten(Schläge As List(Of Schlag))
        ' Example: areas 2.0 and 3.0 under NutzNummer 0 and 1.5 under NutzNummer 2 give FlächeErst
        ' 5.0 and FlächeWeiter 1.5.
        Dim FlächenJeNutzung = From d In Schläge
                Group By NutzNummer = d.NutzNummer Into Group
                Select New With {Key .NutzNummer = NutzNummer, .GFläche = Group.Sum(Function(s) s.Flaeche)}

        ' Reset first because the Weiter totals accumulate with +=, and when no NutzNummer 0 group
        ' exists the Erst values must stay zero.
        FlächeErst = 0.0
        AnzahlErst = 0
        FlächeWeiter = 0.0
        AnzahlWeiter = 0

        For Each g In FlächenJeNutzung
            If g.NutzNummer = 0 Then
                FlächeErst = g.GFläche
            Else
                FlächeWeiter += g.GFläche
            End If
        Next
        Dim AnzahlJeNutzung = From d In Schläge
                 Group By NutzNummer = d.NutzNummer Into Group
                 Select New With {Key .NutzNummer = NutzNummer, .SchlagZahl = Group.Count}

        For Each g In AnzahlJeNutzung
            If g.NutzNummer = 0 Then
                AnzahlErst = g.SchlagZahl
            Else
                AnzahlWeiter += g.SchlagZahl
            End If

        Next
        If AnzahlWeiter = 0 Then
            HatWeitere = False
        Else
            HatWeitere = True
        End If
        OnPropertyChanged("FlächeErst")
        OnPropertyChanged("FlächeWeiter")
        OnPropertyChanged("AnzahlErst")
        OnPropertyChanged("AnzahlWeiter")
        OnPropertyChanged("HatWeitere")
    End Sub


    Public Property FlächeErst As Double

    Public Property FlächeWeiter As Double

    Public Property AnzahlErst As Integer

    Public Property AnzahlWeiter As Integer

    Public Property HatWeitere As Boolean

    Public Property WahlFläche As Double

    Public Property WahlAnzahl As Integer


    Public Property HatWahl As Boolean

    Public Sub MultiSchläge(value As ObservableCollection(Of Schlag))
        ' On an empty or missing selection only HatWahl changes; WahlFläche and WahlAnzahl keep
        ' their previous values.
        If value Is Nothing OrElse value.Count = 0 Then

            HatWahl = False
        Else

            WahlFläche = value.Sum(Function(S) S.Flaeche)
            WahlAnzahl = value.Count

            HatWahl = True
        End If
        OnPropertyChanged("HatWahl")
        OnPropertyChanged("WahlAnzahl")
        OnPropertyChanged("WahlFläche")
    End Sub

End Class
