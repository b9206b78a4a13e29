''' <summary>
''' Edits and validates a pasture booking's animal type, head count and hours, all read and written
''' through WeideDaten, which must be set before any of them is used. The constructor fills TierView
''' with one entry per distinct animal type among the current farm's stock records for p's year that
''' have grazing hours and are shown. The IDataErrorInfo indexer checks one property per call,
''' stores the outcome in bArt, bAnzahl or bStunden and raises DatenOK, the And of all three flags.
''' On a new booking, choosing a type copies count and hours from the first matching stock record
''' with grazing days, then notifies both properties.
''' </summary>
Public Class VmWeidetier
    Inherits ViewModelMaster
    Implements ComponentModel.IDataErrorInfo


    Public Property TierView As List(Of Datenmodel.Stammdaten.Tierarten.Tierart)
    Public IstNeubuchung As Boolean


    ''' <summary>
    ''' Erfüllt IDataErrorInfo _Item ist zuständig für die Error Check
    ''' </summary>
    ''' <param name="columnName"></param>
    ''' <returns></returns>
    Default Public ReadOnly Property Item(columnName As String) As String Implements ComponentModel.IDataErrorInfo.Item
        Get

            Dim Eintrag = ""

            Select Case columnName

                Case "AktuelleTierart"

                    bArt = Prüfen.ObjektCheck(AktuelleTierart, Eintrag)

                Case "Tierzahl"

                    bAnzahl = Prüfen.WertCheck(Tierzahl, Eintrag)
                Case "Stunden"

                    bStunden = Prüfen.WertCheck(Stunden, Eintrag)

            End Select

            OnPropertyChanged("DatenOK")

            Return Eintrag
        End Get
    End Property

    ''' <summary>
    ''' Geht auf Erfüllt IDataErrorInfo prüft generell auf Fehler
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public ReadOnly Property [Error] As String Implements ComponentModel.IDataErrorInfo.Error
        Get
            Return ""
        End Get
    End Property


    Dim bArt, bAnzahl, bStunden

    ''' <summary>
    ''' Löst Buttom aus
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public ReadOnly Property DatenOK As Boolean
        Get
            Return bArt And bAnzahl And bStunden
        End Get
    End Property

    Public Property Tierzahl As Double
        Get
            Return WeideDaten.Tierzahl
        End Get
        Set(value As Double)
            WeideDaten.Tierzahl = value
        End Set
    End Property

    Public Property Stunden As Double
        Get
            Return WeideDaten.Stunden
        End Get
        Set(value As Double)
            WeideDaten.Stunden = value
        End Set
    End Property

    Public Property AktuelleTierart As Datenmodel.Stammdaten.Tierarten.Tierart
        Get
            Return WeideDaten.Tierart
        End Get
        Set(value As Datenmodel.Stammdaten.Tierarten.Tierart)
            WeideDaten.Tierart = value
            If IstNeubuchung = True Then
                Dim Bestand = DModell.Grunddaten.Tierbestand.Tierbestandsliste.Values.Where(Function(T) T.Tierart Is value AndAlso T.Jahr = DModell.AktuellesJahr AndAlso T.Betrieb Is DModell.AktuellerBetrieb AndAlso T.Weidetage > 0).FirstOrDefault

                If Not IsNothing(Bestand) Then
                    WeideDaten.Tierzahl = Bestand.Anzahl
                    WeideDaten.Stunden = Bestand.Weidestunden
                    OnPropertyChanged("Tierzahl")
                    OnPropertyChanged("Stunden")
                End If

            End If
        End Set
    End Property

    Public Property WeideDaten As Datenmodel.Buchen.WeideDetail

    Sub New(p As SchlagBuchungen)
        TierView = New List(Of Datenmodel.Stammdaten.Tierarten.Tierart)


        Dim Bestände As IEnumerable(Of Datenmodel.GrundDaten.Tierbestandsdaten.Tierbestand)

        Bestände = (From T In DModell.Grunddaten.Tierbestand.Tierbestandsliste.Values _
               Where T.Betrieb Is DModell.AktuellerBetrieb _
               And T.Jahr = p.AktuellesJahr _
               And T.Weidestunden > 0 _
               And T.Anzeigen)

        Dim NachTierart = Bestände.GroupBy(Function(T) T.Tierart, Function(Tierart, d) New With {Tierart, .Tiere = d})

        For Each Te In NachTierart

            TierView.Add(Te.Tierart)


        Next

    End Sub

End Class
