' Defines the catch-crop list and its elements. ZwischenFruechte maps the Zwischenfrucht table's
' columns onto Zwischenfrucht properties. For rows in the old Access layout it also fills both
' unit fields and derives the legume share from the row's boolean Leguminose column.
' Zwischenfrucht then classifies itself as a legume from that share.
Imports Datenmodel.Datenbank
Imports Datenmodel.Stuff.KeyFunktionen

Namespace Betriebsmittel

    Public Class ZwischenFruechte
        Inherits DatenMaster

        Public Property ZFListe As New ObservableDictionary(Of Guid, Zwischenfrucht)

        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            HauptKlasse = True
            Variablenname = "ZFListe"
            MyType = GetType(Zwischenfrucht)
            _datenArt = UUIDArt.Zwischenfrucht
            Tabelle = New Datenbank.Tabelle(Me, "Zwischenfrucht", "tblZwischenfrüchte",
                                             New Dictionary(Of String, Spalte) From {
                                                 {"Id", New Spalte("ZFID", DatenArt.UUID, UUIDArt.Zwischenfrucht)},
                                                 {"geloescht", New Spalte("", DatenArt.BOOL)},
                                                 {"Name", New Spalte("Zwischenfrucht", DatenArt.VARCHAR(50))},
                                                 {"GrundPreis", New Spalte("", DatenArt.DOUBLE_)},
                                                 {"DosierEH", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten)},
                                                 {"PreisEH", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten)},
                                                 {"Winterhart", New Spalte("Winterhart", DatenArt.BOOL)},
                                                 {"Leguminosenanteil", New Spalte("", DatenArt.INT)}
                                             })
        End Sub

        Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object

            ' Only rows in the old Access layout are adjusted; otherwise the element is returned
            ' unchanged.
            If Tabelle.AccessAlt Then
                ' Old-layout rows get element 2 of each unit list as DosierEH and PreisEH.
                o.DosierEH = Datenmodel.Stammdaten.DosierEH.GetElement(2)
                o.PreisEH = Datenmodel.Stammdaten.PreisEH.GetElement(2)

                ' A true Leguminose flag becomes a share: ZFID 5, 19 and 21 get 100 and any other
                ' gets 60. Both values reach the 60 threshold of IstLegumiose, so every flagged
                ' row counts as a legume. A false flag leaves the share as it was loaded.
                Dim tmp = getDBItem(row, "Leguminose", DatenArt.BOOL)
                If tmp Then
                    Select Case CInt(getDBItem(row, "ZFID", Nothing))
                        Case 5, 19, 21
                            o.Leguminosenanteil = 100
                        Case Else
                            o.Leguminosenanteil = 60
                    End Select
                End If
            End If

            Return o
        End Function
    End Class

    Public Class Zwischenfrucht
        Inherits BetriebsmittelElementMaster
        Public Sub New(P As DatenMaster)
            parent = P
        End Sub
        Public Property BWCode As String

        Public Property Leguminosenanteil As Integer?
        Public Property Winterhart As Boolean
        ''' <summary>
        ''' A share below 60 gives False, and so does an unset share, because the nullable
        ''' comparison yields Nothing, which If treats as False. For example, 50 gives False and 60
        ''' gives True.
        ''' </summary>
        Public ReadOnly Property IstLegumiose As Boolean
            Get
                Return If(Leguminosenanteil >= 60, True, False)
            End Get
        End Property
        Public Overrides ReadOnly Property MittelTyp As MittelTypen
            Get
                Return MittelTypen.Zwischenfrucht
            End Get
        End Property
    End Class

End Namespace
