' Edits one Terminals.Terminal held in Daten and validates its input for WPF through
' IDataErrorInfo. The binding engine asks Item for each property; ItemCheck checks the value,
' keeps the result in bName, bKennung or bZeit and raises a change of DatenOK, which combines
' those results by device type. MaschinenView lists the machines the terminal can be linked to.
' Daten must be set before any property is read, since every getter reads it.
Imports DatenVerwaltung.Merkmale
Imports PfLogos
Imports System.ComponentModel
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Maschinen

Namespace AutoDoku
    Public Class VmDeviceEdit
        Inherits ViewModellMaster
        Implements IDataErrorInfo

        Public Sub New()
            MyBase.New
            ' The filter keeps only machines that are shown and whose MaschinenTyp Id is 1 or 5;
            ' any other item is rejected.
            MaschinenView = New ListCollectionView(DModell.Grunddaten.Maschinen.MaschinenListe.DataCollection)
            Dim f As New VmDeviceEdit.MaschinenFilter
            MaschinenView.Filter = AddressOf f.Filter
        End Sub
        Private Class MaschinenFilter
            Public Sub New()
                MyBase.New
            End Sub
            Public Function Filter(item As Object) As Boolean
                Dim DE As Maschine = TryCast(item, Maschine)
                If DE IsNot Nothing Then
                    If DE.Anzeigen Then
                        If DE.MaschinenTyp.Id = 1 OrElse DE.MaschinenTyp.Id = 5 Then
                            Return True
                        End If
                    End If
                End If
                Return False
            End Function
        End Class
        Public Property Daten As Terminals.Terminal

        ''' <summary>
        ''' A Trackingbox needs a valid Name and Kennung, plus a valid time only when KeineZuordnung
        ''' is set; other types need only Name. For example a Trackingbox with KeineZuordnung False
        ''' and bName and bKennung True is OK whatever bZeit holds; each flag stays False until
        ''' ItemCheck has run for its field.
        ''' </summary>
        Public ReadOnly Property DatenOK As Boolean
            Get
                If Daten.GeraeteTyp = Datenmodel.GrundDaten.GeraeteTypen.Trackingbox Then
                    Return bKennung And bName And ((If(Daten.KeineZuordnung, bZeit, True)))
                End If
                Return bName
            End Get
        End Property
        Public Property MaschinenView As ListCollectionView
        Private bKennung As Boolean
        ''' <summary>
        ''' Stored with a leading "T": the setter turns "123" into "T123", and the getter removes
        ''' every "T", so an empty or Nothing Kennung shows as "".
        ''' </summary>
        Public Property Kennung() As String
            Get
                Return If(String.IsNullOrEmpty(Daten.Kennung), "", Daten.Kennung.Replace("T", ""))
            End Get
            Set(ByVal value As String)
                Daten.Kennung = "T" + value
            End Set
        End Property
        Public ReadOnly Property IstLBox() As Boolean
            Get
                Return Daten.GeraeteTyp = Datenmodel.GrundDaten.GeraeteTypen.Trackingbox
            End Get
        End Property

        Public ReadOnly Property IstApp() As Boolean
            Get
                Return Daten.GeraeteTyp = Datenmodel.GrundDaten.GeraeteTypen.AppTracking
            End Get
        End Property
        Dim bName As Boolean

        Public Property KeineZuordnung() As Boolean
            Get
                Return Daten.KeineZuordnung
            End Get
            Set(ByVal value As Boolean)
                Daten.KeineZuordnung = value
                ' Turning KeineZuordnung off also resets zeitpunkt to 0.
                If Not value Then
                    Daten.zeitpunkt = 0
                End If
                OnPropertyChanged("KeineZuordnung")
            End Set
        End Property
        Dim bZeit As Boolean
        Private _ZeitPunkt As String
        ''' <summary>
        ''' The entered text is kept in _ZeitPunkt and refilled from Daten.Trennzeitpunkt when
        ''' empty; the setter checks it first and writes it to Daten only when valid, so invalid
        ''' text stays in the view model.
        ''' </summary>
        Public Property ZeitPunkt() As String
            Get
                If String.IsNullOrEmpty(_ZeitPunkt) Then
                    _ZeitPunkt = Daten.Trennzeitpunkt
                End If
                Return _ZeitPunkt
            End Get
            Set(ByVal value As String)
                _ZeitPunkt = value
                ItemCheck("ZeitPunkt")
                If bZeit Then
                    Daten.Trennzeitpunkt = value
                End If

            End Set
        End Property

        Public Property Farbe() As Object
            Get
                Return Daten.Farbe
            End Get
            Set(ByVal value As Object)
                ' The value is taken as a color string and converted before it is stored in
                ' Daten.Farbe.
                Daten.Farbe = System.Windows.Media.ColorConverter.ConvertFromString(CStr(value))
                OnPropertyChanged("Farbe")
            End Set
        End Property
        Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
            Get
                Return (ItemCheck(columnName))
            End Get
        End Property
        Public ReadOnly Property [Error]() As String Implements IDataErrorInfo.Error
            Get
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' Feldname starts empty and receives the error text; "" means valid, and unknown column
        ''' names also return "" while still raising DatenOK.
        ''' </summary>
        Public Function ItemCheck(columnName As String) As String
            Dim Feldname As String = ""
            Select Case columnName
                Case "Name"
                    bName = Prüfen.WertCheck(Daten.Name, Feldname, 3, False, False, Nothing, 0, False)
                Case "Kennung"
                    bKennung = Prüfen.WertCheck(Kennung, Feldname, 6, False, False, Nothing, 0, False)
                Case "ZeitPunkt"
                    bZeit = False
                    ' "7:05" passes with hour 7 and minute 5, "24:00" fails the hour range, and
                    ' "7:05:00" fails because it splits into three parts.
                    If ZeitPunkt.Contains(":") Then
                        Dim a = ZeitPunkt.Split(":"c)
                        If a.Length = 2 AndAlso Integer.TryParse(a(0), 0) AndAlso Integer.TryParse(a(1), 0) Then
                            If CInt(a(0)) < 24 AndAlso CInt(a(0)) >= 0 AndAlso CInt(a(1)) < 60 AndAlso CInt(a(1)) >= 0 Then
                                bZeit = True
                            End If
                        End If
                    End If
                    If bZeit = False Then
                        Feldname = "Zeitpunkt muss im Format HH:MM angegeben werden."
                    End If
            End Select
            OnPropertyChanged("DatenOK")
            Return Feldname
        End Function
    End Class

End Namespace
