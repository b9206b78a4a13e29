' Describes the table and row type for species-count booking details, kept as one column group per
' collective booking. ArtenGLDetails is the list holder: on a client it is one lazily built shared
' instance, and on the server each request gets a fresh one bound to the given data model.
' ResetAll rebuilds the column map, so the constructor must set the type and UUID kind first. Each
' ArtenGLDetail row stores one section number and a packed text value whose length gives the
' species count.
Imports Datenmodel.Datenbank
Imports Datenmodel.Stuff

Namespace Buchen
Public Class ArtenGLDetails
    Inherits BuchungsDetailMaster

    ''' <summary>
    ''' Built on first access with the client's global data model; ExecutionAndPublication lets only
    ''' one thread run the factory.
    ''' </summary>
    Private Shared ReadOnly _instance As New Lazy(Of ArtenGLDetails)(Function() New ArtenGLDetails(Daten.Instance()), Threading.LazyThreadSafetyMode.ExecutionAndPublication)

    Public Shared Function Instance(Optional datenmodel As Daten = Nothing) As ArtenGLDetails
        ' Server callers get a new unshared instance each call, bound to the model they pass in;
        ' the shared instance is never used there.
        If Daten.isServer Then Return New ArtenGLDetails(datenmodel)
        Return _instance.Value
    End Function
    Public Sub New(datenmodel As Daten)
        MyBase.New(datenmodel)
        realParent = False
        Variablenname = "BuchungsDetailListe"
        MyType = GetType(ArtenGLDetail)
        _datenArt = Stuff.KeyFunktionen.UUIDArt.ArtenGLDetail
        ResetAll()
    End Sub
    Public Overrides Sub ResetAll()
        ' Id is this detail's own key, and Sammelbuchung links each row to its owning collective
        ' booking's Id column.
        Tabelle = New Datenbank.Tabelle(Me, "ArtenGLDetail", "",
                                        New Dictionary(Of String, Spalte) From
                                        {{"Id", New Spalte("", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.ArtenGLDetail, Nothing, False)},
                                          {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
                                         {"Sammelbuchung", New Spalte("", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Sammelbuchung, "Id")},
                                         {"Abschnitt", New Spalte("", Datenbank.DatenArt.INT)},
                                          {"ValueArray", New Spalte("", Datenbank.DatenArt.VARCHAR(120))}})


    End Sub
End Class
Public Class ArtenGLDetail
    Inherits BuchungsDetailElementMaster

    Sub New(P As DatenMaster)
        parent = P
        Bereich = BuchungsBereich.ArtenReichtum
    End Sub
    ''' <summary>
    ''' Anzahl der Abschnitte in einem einzelnen Durchgang
    ''' </summary>
    Public Property Abschnitt As Integer
    Public Property ValueArray As String

    Public ReadOnly Property ArtenAnzahl As Integer
        Get
            If ValueArray IsNot Nothing Then
                ' Counts entries as (Length + 1) / 3, so a length of 8 gives 9 / 3 = 3; Math.Round
                ' rounds to even, so a length of 6 gives 2.33 and returns 2.
                Return Math.Round((ValueArray.Length + 1) / 3, 0)
            End If
            ' A missing value counts as no species rather than raising an error.
            Return 0
        End Get
    End Property

End Class
End Namespace
