' Carries the choices for one print run with no logic of its own: a title, the Schlag and Satz
' lists to print, and a set of yes/no switches. A generic dictionary type that adds nothing to its
' Datenmodel base sits alongside it.
Imports Datenmodel
Imports Datenmodel.GrundDaten

Public Class DruckUmfang
    Public Property Titel As String
    ''' <summary>
    ''' Nothing initializes either list, so both stay Nothing until a caller assigns them.
    ''' </summary>
    Public Property Schlagliste As List(Of Schlaege.Schlag)
    Public Property Satzliste As List(Of Saetze.Satz)
    Public Property MM As Boolean
    Public Property BE As Boolean
    Public Property PS As Boolean
    Public Property MD As Boolean
    Public Property WD As Boolean
    Public Property WA As Boolean
    Public Property KO As Boolean
    Public Property SO As Boolean
    Public Property ER As Boolean
    Public Property Weide As Boolean
    Public Property AGL As Boolean
    Public Property Wartezeit As Boolean
    Public Property SchlagKommetarJahr As Boolean
    Public Property SchagDauerKommentar As Boolean
    Public Property DungSumme As Boolean
    Public Property VorErnte As Boolean
    Public Property BeratungsKommentare As Boolean
    Public Property VorernteDokumentation As Boolean
    Public Property Versorgung As Boolean
    Public Property Flurstuecke As Boolean
    Public Property BlackWhite As Boolean


End Class


''' <summary>
''' Adds no members; unqualified Dictionary references in this project bind to this type rather than
''' an imported one.
''' </summary>
Public Class Dictionary(Of TKey, TValue)
    Inherits Datenmodel.Dictionary(Of TKey, TValue)
End Class
