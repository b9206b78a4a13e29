' Loads per-year values for each Betrieb from tblNBErg into JahresWerte and, for the old Access
' layout, merges N and P figures from tblNBJahre into those same elements. JahresWerte.Init loads
' its own table first and only then runs JahresWerteNP. For each row, JahresWerteNP looks up the
' matching non-simulated Jahreswert by Betrieb and Jahr, then either updates it or adds a new one
' to the JahresWerte list. In the old layout, simulated years are recognised from the Betrieb
' number and stored with Simuliert set.
Namespace GrundDaten

Public Class JahresWerte
    Inherits DatenMaster
    Public Property JahresWertListe As ObservableDictionary(Of Guid, Jahreswert) = New ObservableDictionary(Of Guid, Jahreswert)

    Sub New(ByVal Datenmodel As Daten)
        MyBase.New(Datenmodel)
        HauptKlasse = True

        Variablenname = "JahresWertListe"
        MyType = GetType(Jahreswert)
        _datenArt = Stuff.KeyFunktionen.UUIDArt.JahresWert
        Tabelle = New Datenbank.Tabelle(Me, "Jahreswert", "tblNBErg", New Dictionary(Of String, Spalte) From {{"Id", New Spalte("NeID", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.JahresWert, Nothing, False, False)},
                                                     {"Betrieb", New Spalte("Betrieb", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Betrieb, "Id", False, False)},
                                                       {"Jahr", New Spalte("", Datenbank.DatenArt.INT)},
                                                       {"N", New Spalte("", Datenbank.DatenArt.INT)},
                                                       {"P", New Spalte("", Datenbank.DatenArt.INT)},
                                                       {"NLeguminosen", New Spalte("", Datenbank.DatenArt.INT)},
                                                       {"NDeposition", New Spalte("Ndepostition", Datenbank.DatenArt.INT)},
                                                       {"AckerFutterAnteil", New Spalte("AFuAnteil", Datenbank.DatenArt.INT)},
                                                       {"GVBesatz", New Spalte("GV", Datenbank.DatenArt.DOUBLE_)},
                                                       {"WasserBiogas", New Spalte("WasserBiogas", Datenbank.DatenArt.DOUBLE_)},
                                                       {"WasserGuelle", New Spalte("WasserGülle", Datenbank.DatenArt.DOUBLE_)},
                                                       {"Simuliert", New Spalte("", Datenbank.DatenArt.BOOL)},
                                                       {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)}
                                                     }, False, Nothing)
    End Sub
    ''' <summary>
    ''' Only for the old Access layout, derives Jahr from the integer NeID. Values below 10000 are
    ''' taken as the year itself, and larger ones are divided by 100 with integer division, so
    ''' 201503 gives 2015.
    ''' </summary>
    Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
        If Tabelle.AccessAlt Then
            Dim JWert As Integer = getDBItem(row, "NeID", Nothing)
            Dim Betr As Integer = getDBItem(row, "Betrieb", Nothing)
            If JWert < 10000 Then
                o.Jahr = JWert
            Else
                o.Jahr = JWert \ 100
            End If
            ' Simmulierte Jahre erkennen
            If Betr > 900 And Betr < 1000 _
           OrElse Betr = 1028 _
           OrElse Betr = 1156 _
           OrElse Betr = 1412 Then
                ' For Betrieb values 901 to 999 and the three listed values, the row counts as
                ' simulated. Jahr is recomputed by subtracting Betr from NeID, and the farm is
                ' looked up by Betr minus 900, so 905 resolves to Betrieb value 5 and 1028 to 128.
                o.Jahr = (JWert - Betr) / 100
                o.Simuliert = True
                o.Betrieb = Datenmodel.Grunddaten.Betriebe(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Betrieb, Betr - 900, Nothing))
            End If
        End If

        ' The element is returned in every case; outside the old layout this method leaves it
        ' unchanged.
        Return o

    End Function
    Public Overrides Function Init() As Boolean
        If Not MyBase.Init() Then Return False

        ' The base load must succeed before this merge, because JahresWerteNP searches
        ' JahresWertListe for existing entries; with the list still empty, every tblNBJahre row
        ' would become a new element.
        If Tabelle.AccessAlt Then
            Dim NP As New JahresWerteNP(Datenmodel)
            NP.Init()
        End If
        Return True
    End Function

    Public Class Jahreswert
        Inherits DatenElemetMaster
        Public Property Betrieb As Betriebe.Betrieb
        Public Property Jahr As Integer
        Public Property WasserGuelle As Double
        Public Property WasserBiogas As Double
        Public Property NDeposition As Integer
        Public Property GVBesatz As Double
        Public Property AckerFutterAnteil As Integer
        Public Property Simuliert As Boolean
        ''' <summary>
        ''' Nullable, unlike the other integer values, so an entry can hold no N or P value at all
        ''' instead of zero.
        ''' </summary>
        Public Overloads Property N As Integer?
        Public Overloads Property P As Integer?
        Public Property NLeguminosen As Integer

        Sub New(P As DatenMaster)
            parent = P
        End Sub
    End Class
End Class

''' <summary>
''' Reads tblNBJahre only to merge its figures into JahresWerte; ElementIsCreated does not put
''' anything into this class's own JahresWertListe.
''' </summary>
Public Class JahresWerteNP
    Inherits DatenMaster

    Public Property JahresWertListe As ObservableDictionary(Of Guid, JahresWerte.Jahreswert) = New ObservableDictionary(Of Guid, JahresWerte.Jahreswert)

    Sub New(ByVal Datenmodel As Daten)
        MyBase.New(Datenmodel)
        HauptKlasse = True
        Variablenname = "JahresWertListe"
        MyType = GetType(JahresWerte.Jahreswert)
        _datenArt = Stuff.KeyFunktionen.UUIDArt.JahresWert
        ' Only the Id is mapped, taken from the Jahr column; Jahr, Betrieb, N and P are read
        ' straight from the row in ElementIsCreated.
        Tabelle = New Datenbank.Tabelle(Me, "", "tblNBJahre", New Dictionary(Of String, Spalte) From {{"Id", New Spalte("Jahr", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.JahresWert, Nothing, False, False)}}, False, Nothing)
    End Sub
    Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object

        Dim TWert As Integer = getDBItem(row, "Jahr", Nothing)
        Dim Betrieb As Betriebe.Betrieb = Nothing
        ' The integer Betrieb value is turned into a UUID and then into the Betrieb object, so the
        ' match below can compare object references.
        Betrieb = Datenmodel.Grunddaten.Betriebe(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Betrieb, getDBItem(row, "Betrieb", Nothing), Nothing))

        Dim N As Integer = getDBItem(row, "N", Datenbank.DatenArt.INT)
        Dim P As Double = getDBItem(row, "P", Datenbank.DatenArt.DOUBLE_)

        ' Matches by reference identity of Betrieb, equal Jahr and Simuliert False, so simulated
        ' years never receive these figures; if several entries match, FirstOrDefault takes the
        ' first one.
        Dim J As JahresWerte.Jahreswert = (From kk As JahresWerte.Jahreswert In Datenmodel.Grunddaten.JahresWerte.JahresWertListe.Values Where kk.Betrieb Is Betrieb AndAlso kk.Jahr = TWert AndAlso kk.Simuliert = False).FirstOrDefault
        'Beim Key erkennen ob Jahrwert schon einmal angelegt
        If J IsNot Nothing Then
            J.N = N
            J.P = P
        Else
            ' When no matching year exists, a new element owned by JahresWerte is created, given a
            ' fresh Id and added to its list under that Id.
            J = New JahresWerte.Jahreswert(Datenmodel.Grunddaten.JahresWerte)
            J.Betrieb = Betrieb
            J.Jahr = TWert
            J.N = N
            J.P = P
            J.CreateNewId()

            Datenmodel.Grunddaten.JahresWerte.JahresWertListe.Add(J.Id, J)
        End If
        ' Returns Nothing because the figures have already been written into an existing element
        ' or a newly added one in the JahresWerte list.
        Return Nothing
    End Function
End Class
End Namespace
