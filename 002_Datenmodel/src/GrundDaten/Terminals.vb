' Keeps the terminal entries of the data model in a Guid-keyed dictionary and maps them to
' tblMopad columns for the base class. When loading from the old Access source, ElementIsCreated
' derives the device type and, for app tracking, the employee from the Kennung text, and Init adds
' two fixed entries; for other sources it links the terminal back onto its machine and resets
' confirmation for AgriRouter devices. Each Terminal keeps its split time as minutes with a text
' view, and its color both as text and as a converted WPF color.
Imports System.Windows.Media

Namespace GrundDaten
Public Class Terminals
    Inherits DatenMaster

    Public Property TerminalListe As New ObservableDictionary(Of Guid, Terminal)


    Public Sub New(Datenmodel As Daten)
        MyBase.New(Datenmodel)
        HauptKlasse = True
        Variablenname = NameOf(TerminalListe)
        MyType = GetType(Terminal)
        _datenArt = Stuff.KeyFunktionen.UUIDArt.Terminal
        ' The deleted flag is stored in the Ausblenden column, and Name maps to Beschreibung.
        Tabelle = New Datenbank.Tabelle(Me, "Terminal", "tblMopad",
     New Dictionary(Of String, Spalte) From {
            {NameOf(Terminal.Id), New Spalte("MopID", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Terminal,)},
             {NameOf(Terminal.geloescht), New Spalte("Ausblenden", Datenbank.DatenArt.BOOL)},
    {NameOf(Terminal.KeineZuordnung), New Spalte("", Datenbank.DatenArt.BOOL)},
    {NameOf(Terminal.Mitarbeiter), New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Mitarbeiter, "Id",)},
            {NameOf(Terminal.Maschine), New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Maschine, "Id",)},
           {NameOf(Terminal.GeraeteTyp), New Spalte("", Datenbank.DatenArt.INT)},
           {NameOf(Terminal.zeitpunkt), New Spalte("", Datenbank.DatenArt.INT)},
{NameOf(Terminal.FarbValue), New Spalte("", Datenbank.DatenArt.VARCHAR(10))},
{NameOf(Terminal.Kennung), New Spalte("Kennung", Datenbank.DatenArt.VARCHAR(50))},
          {NameOf(Terminal.Name), New Spalte("Beschreibung", Datenbank.DatenArt.VARCHAR(100))}
       })
    End Sub


    Protected Overrides Function ElementIsCreated(o2 As Object, row As DataRow) As Object
        Dim Termi2 As Terminal = CType(o2, Terminal)
        If Tabelle.AccessAlt = True Then
            Dim help As String = getDBItem(row, "Kennung")
            ' The prefix of Kennung decides the device type; the comparison is case-sensitive, and
            ' any other prefix returns Nothing without passing the row to the base class.
            If help.StartsWith("Mit") Then
                Termi2.GeraeteTyp = GeraeteTypen.AppTracking

                Dim obj = getDBItem(row, "MopID")

                ' For app tracking the row's MopID value is reinterpreted as an employee key and
                ' converted to the employee UUID to find the Mitarbeiter.
                Termi2.Mitarbeiter = Datenmodel.Grunddaten.Mitarbeiter(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Mitarbeiter, obj).Value)

            ElseIf help.StartsWith("T") Then
                Termi2.GeraeteTyp = GeraeteTypen.Trackingbox

            Else
                'ganz unbekanntes Terminal
                Return Nothing

            End If
        Else
            ' Gives the machine of a terminal with Anzeigen set a back reference to it; other
            ' terminals leave their machine untouched.
            If Termi2.Anzeigen AndAlso Termi2.Maschine IsNot Nothing Then
                Termi2.Maschine.Terminal = Termi2
            End If

            ' Bestaetigt defaults to True, but AgriRouter terminals loaded from a non-Access
            ' source start unconfirmed.
            If Termi2.GeraeteTyp = GeraeteTypen.AgriRouter Then Termi2.Bestaetigt = False

        End If

        ' Both paths end in the base handling with the adjusted terminal.
        Return MyBase.ElementIsCreated(Termi2, row)
    End Function


    Public Overrides Function Init() As Boolean
        ' The fixed entries are only added when the base initialisation succeeded.
        If MyBase.Init = False Then Return False

        If Tabelle.AccessAlt Then
            Dim termilisteadd As New Terminal(Me)
            termilisteadd.Name = "Keine Daten Schreiben"
            termilisteadd.GeraeteTyp = GeraeteTypen.Keine
            termilisteadd.Kennung = "keine"
            termilisteadd.CreateNewId()
            ' CreateNewId runs first, then the Id is replaced by the terminal UUID derived from 0,
            ' which also becomes the dictionary key.
            termilisteadd.Id = Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Terminal, 0)
            TerminalListe.Add(termilisteadd.Id, termilisteadd)
            termilisteadd = New Terminal(Me)
            termilisteadd.Name = "Gerätestick"
            termilisteadd.GeraeteTyp = GeraeteTypen.USBstick
            termilisteadd.Kennung = "USBstick"
            termilisteadd.CreateNewId()
            ' Same pattern for the second fixed entry, keyed by the UUID derived from 1.
            termilisteadd.Id = Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Terminal, 1)
            TerminalListe.Add(termilisteadd.Id, termilisteadd)

        End If
        Return True
    End Function

    Public Class Terminal
        Inherits DatenElemetMaster
        Public Sub New(P As DatenMaster)
            parent = P
        End Sub
        Public Property GeraeteTyp As GeraeteTypen
        Public Property Kennung As String
        Public Property Name As String
        Public Property zeitpunkt As Integer

        Public Property Trennzeitpunkt As String
            Get
                ' zeitpunkt counts minutes; e.g. 605 gives "10:05" via integer division and
                ' remainder, and hours are not wrapped, so 1500 gives "25:00".
                If zeitpunkt = 0 Then
                    Return "0:00"
                Else
                    Dim hour = zeitpunkt \ 60
                    Dim minute = zeitpunkt Mod 60
                    Return String.Format("{0:0}:{1:00}", hour, minute)
                End If

            End Get
            Set(value As String)
                ' Expects "h:mm", so "7:30" stores 450; text without exactly one colon resets to
                ' 0, and non-numeric parts make Int32.Parse throw.
                Dim parts() = value.Split(":"c)
                If parts.Count = 2 Then
                    Dim hour = Int32.Parse(parts(0))
                    Dim minute = Int32.Parse(parts(1))

                    zeitpunkt = hour * 60 + minute
                Else
                    zeitpunkt = 0
                End If
            End Set
        End Property
        Public Property Mitarbeiter As Mitarbeitende.Mitarbeiter

        Private _Maschine As Maschinen.Maschine
        Public Property Maschine As Maschinen.Maschine
            Get
                Return _Maschine
            End Get
            Set(value As Maschinen.Maschine)
                _Maschine = value
            End Set
        End Property
        Public Property Bestaetigt As Boolean = True
        Public Property KeineZuordnung As Boolean

        Private _FarbValue As String

        Public Property FarbValue As String
            Get
                Return _FarbValue
            End Get
            Set(value As String)
                _FarbValue = value
                ' On the server the color conversion is skipped and only the text is kept; Farbe
                ' then converts lazily when first read.
                If Not Datenmodel.IstServer Then FarbValueChange()
            End Set
        End Property

        Private Sub FarbValueChange()
            If Not String.IsNullOrWhiteSpace(_FarbValue) Then
                ' Normalizes accepted WPF color text to the #AARRGGBB form, e.g. "Red" becomes
                ' "#FFFF0000"; text the converter rejects raises an exception.
                Dim _color = ColorConverter.ConvertFromString(_FarbValue)
                If _color IsNot Nothing Then _FarbValue = _color.ToString()
            End If


            ' An empty value is passed as Nothing, which the converter returns as Nothing, so
            ' Farbe is cleared.
            _Farbe = ColorConverter.ConvertFromString(If(_FarbValue = "", Nothing, _FarbValue))
        End Sub
        Private _Farbe As Object
        Public Property Farbe As Object
            Get
                ' Cached: the conversion runs only while _Farbe is Nothing, e.g. after the server
                ' path stored only the text.
                If _Farbe Is Nothing Then
                    _Farbe = ColorConverter.ConvertFromString(If(_FarbValue = "", Nothing, _FarbValue))
                End If

                Return _Farbe
            End Get
            Set(value As Object)
                ' Writes the color back as text and converts again regardless of IstServer;
                ' Nothing clears both text and color.
                _FarbValue = If(value Is Nothing, "", value.ToString())
                FarbValueChange()
            End Set
        End Property
    End Class

End Class
End Namespace
