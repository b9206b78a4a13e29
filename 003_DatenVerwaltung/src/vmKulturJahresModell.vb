''' <summary>
''' Averages a crop's recent yields from vmJahresWert objects and picks the yield to use.
''' NeuBewerten must run after VorJahresListe and Jahr are set; GetErtrag then returns the average
''' only when exactly five years qualified, else the manual yield.
''' </summary>
Public Class vmKulturJahresModell
    Inherits ViewModellMaster
    Property Verändert As Boolean
    Public Property Kultur As Datenmodel.GrundDaten.Kulturen.Kultur
    Public Property Flaeche As Double
    Public Property Anzahl As Integer
    Public Property DokumentiereErtäge As Double
    Property HatFuenfJahre As Boolean
    Property HandErtrag As Double
        Get
            ' Reads and writes the yield stored on JahresModell, so JahresModell must be set.
            Return JahresModell.Ertrag
        End Get
        Set(value As Double)
            JahresModell.Ertrag = value
            Verändert = True
        End Set
    End Property

    Public Property JahresModell As Datenmodel.GrundDaten.JahresErtragsModelle.JahresErtragsModell

    Public Property VorJahresListe As New List(Of vmJahresWert)
    Public Property Jahr As Integer

    Public Property JahresWertListe As New ObjectModel.ObservableCollection(Of Jahresertrag)

    Public Function GetErtrag() As Double
        If HatFuenfJahre = True Then
            Return DokumentiereErtäge
        End If
        Return HandErtrag
    End Function

    Public Sub NeuBewerten()
        Verändert = True
        JahresWertListe.Clear()
        Dim summeErträge = 0.0
        'die liste durchlaufen 
        For Each kjaliste In VorJahresListe
            'Sind dort Daten vorhanden und ist er innerhalb der Fünfjahresperiod
            If kjaliste.Ertrag > 0 AndAlso kjaliste.KulturErtrag.Jahr > (Jahr - 6) Then
                ' Only years with a yield above 0 and later than Jahr minus 6 count, so for Jahr =
                ' J years J-5 onward, with no upper bound.
                JahresWertListe.Add(New Jahresertrag With
                {
                   .Jahr = kjaliste.KulturErtrag.Jahr,
                   .Ertrag = kjaliste.Ertrag
                })
                summeErträge += kjaliste.Ertrag
            End If
        Next
        ' With no qualifying year the previous average stays.
        If JahresWertListe.Count > 0 Then
            DokumentiereErtäge = summeErträge / JahresWertListe.Count
        End If
        HatFuenfJahre = (JahresWertListe.Count = 5)
        OnPropertyChanged("DokumentiereErtäge")
        OnPropertyChanged("HatFuenfJahre")
    End Sub
    Class Jahresertrag
        Property Jahr As Integer
        Property Ertrag As Double
    End Class
End Class
