' Keeps yearly yield values per Kultur and Betrieb as KulturJahresErtrag elements keyed by Guid,
' mapped to tblErtragsWerte through a Tabelle. On the old Access path, each loaded row can carry
' hand-entered yields for up to six earlier years. ElementIsCreated turns these into extra
' elements unless ErtragsListe already holds an entry for that Betrieb, Kultur and year.
Imports Datenmodel.Datenbank
Imports Datenmodel.Stuff.KeyFunktionen
Namespace GrundDaten
Public Class KulturJahesErtraege

    Inherits DatenMaster

    Public Class KulturJahresErtrag
        Inherits DatenElemetMaster

        Public Sub New(P As DatenMaster)
            parent = P
        End Sub

        Public Property Jahr As Integer
        Public Property Kultur As Kulturen.Kultur
        Public Property Betrieb As Betriebe.Betrieb
        Public Property Ertrag As Double

    End Class

    ''' <summary>
    ''' Holds all yield entries keyed by Id; ElementIsCreated searches it for years that already
    ''' exist.
    ''' </summary>
    Public Property ErtragsListe As New ObservableDictionary(Of Guid, KulturJahresErtrag)

    Public Sub New(Datenmodel As Daten)
        MyBase.New(Datenmodel)
        Variablenname = "ErtragsListe"
        MyType = GetType(KulturJahresErtrag)

        _datenArt = UUIDArt.KulturJahresErtrag

        ' Ertrag is read from the column HandErtrag; Kultur and Betrieb are UUID references
        ' resolved through their Id.
        Tabelle = New Tabelle(Me, "KulturJahresertrag", "tblErtragsWerte", New Dictionary(Of String, Spalte) From {
            {"Id", New Spalte("", DatenArt.UUID, UUIDArt.KulturJahresErtrag)},
            {"geloescht", New Spalte("", DatenArt.BOOL)},
             {"Jahr", New Spalte("Jahr", DatenArt.INT)},
             {"Ertrag", New Spalte("HandErtrag", DatenArt.DOUBLE_)},
             {"Kultur", New Spalte("Kultur", DatenArt.UUID, UUIDArt.Kultur, "Id")},
             {"Betrieb", New Spalte("Betrieb", DatenArt.UUID, UUIDArt.Betrieb, "Id")}
        })
    End Sub

    Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
        If Tabelle.AccessAlt Then
            Dim neu = CType(o, KulturJahresErtrag)
            ' V1Hand to V6Hand hold yields for 1 to 6 years before the row's Jahr; for example, a
            ' row with Jahr Y and V2Hand 35 adds an entry for Y − 2 with Ertrag 35, and a null
            ' column adds nothing.
            For i = 1 To 6
                Dim handErtrag As Double? = getDBItem(row, "V" & i & "Hand", DatenArt.DOUBLE_)
                If handErtrag IsNot Nothing Then
                    Dim exist As Boolean = False
                    For Each elm In ErtragsListe.Values

                        ' Betrieb and Kultur are compared by reference, so a match needs the same
                        ' loaded objects, not just equal values.
                        If elm.Betrieb Is neu.Betrieb AndAlso elm.Kultur Is neu.Kultur AndAlso elm.Jahr = neu.Jahr - i Then
                            exist = True
                            Exit For
                        End If
                    Next
                    If Not exist Then
                        ' The clone gets the shifted year, the column value and a fresh Id before
                        ' addToMap registers it; the row's own element o is returned unchanged.
                        Dim vorjahresErtrag = CType(neu.Clone(Nothing), KulturJahresErtrag)
                        vorjahresErtrag.Jahr -= i
                        vorjahresErtrag.Ertrag = handErtrag
                        vorjahresErtrag.CreateNewId()
                        addToMap(vorjahresErtrag)
                    End If
                End If
            Next
        End If

        Return o
    End Function


End Class
End Namespace
