' View model for editing one stock record held in Daten, exposing filterable views of animal types
' and housing forms plus per-field validation through IDataErrorInfo. Choosing a group in
' Tiergattung narrows TierView, and choosing a Tierart narrows HaltungsformView using that type's
' Filter bitmask. Each validation query for a column sets one of four flags, and DatenOK combines
' them.
Imports Datenmodel
Imports Datenmodel.Stammdaten
Imports System.ComponentModel
Imports System.Windows.Data

Namespace Betriebsmittel
    Public Class vmTierEdit
        Inherits ViewModellMaster
        Implements IDataErrorInfo

        ''' <summary>
        ''' Must be assigned before binding, because the Tierart accessors and the validation
        ''' indexer dereference it without a null check.
        ''' </summary>
        Public Property Daten As GrundDaten.Tierbestandsdaten.Tierbestand

        Public Property TierView As New ListCollectionView(DModell.Stammdaten.Tierart.GetList)
        Public ReadOnly Property DatenOK As Boolean
            Get
                ' Every flag starts False and is set only when the indexer is queried for its
                ' column, so this stays False until all four kinds of field have been validated.
                Return bArt And bZahl And bVerfa And bWeide
            End Get
        End Property
        Public Property Tierart As Tierarten.Tierart
            Get
                Return Daten.Tierart
            End Get
            Set(value As Tierarten.Tierart)
                Daten.Tierart = value
                ' Clearing the type leaves HaltungsformView with whatever filter the previous type
                ' applied.
                If value Is Nothing Then Exit Property
                HaltungsFilter.FormWert = value.Filter
                FilterHaltungsFrom()
            End Set
        End Property

        Private HaltungsFilter As New HaltungsformenFilter
        Private Sub FilterHaltungsFrom()
            ' Reassigning Filter makes the view re-evaluate its items against the current
            ' FormWert, even though the delegate target is the same shared filter object.
            HaltungsformView.Filter = AddressOf HaltungsFilter.Filter
        End Sub
        Public Property HaltungsformView As New ListCollectionView(DModell.Stammdaten.Haltungsform.GetList)

        Public Function ItemCheck(cName As String) As String
            Return Me(cName)
        End Function

        Private bArt, bZahl, bVerfa, bWeide As Boolean

        ''' <summary>
        ''' Returns an empty string for a valid field or a message for an invalid one; columns not
        ''' listed return empty and change no flag.
        ''' </summary>
        Default Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
            Get
                Dim cMsg As String = ""
                Select Case columnName
                    Case "Anzahl"
                        ' The Boolean result of the check becomes the quantity flag.
                        bZahl = Prüfen.WertCheck(Daten.Anzahl, cMsg, 0, True, False, Nothing, 0, False)
                    Case "Tierart"
                        If Daten.Tierart Is Nothing Then
                            bArt = False
                            cMsg = "Eintrag wählen"
                        Else
                            bArt = True
                        End If
                    Case "Haltungsform"
                        If Daten.Haltungsform Is Nothing Then
                            bVerfa = False
                            cMsg = "Eintrag wählen"
                        Else
                            bVerfa = True
                        End If
                    Case "Weidestunden"
                        ' Both pasture columns write the same flag, e.g. 4 hours with 0 days gives
                        ' False, and the last column validated decides it.
                        If Daten.Weidestunden > 0 AndAlso Daten.Weidetage = 0 Then
                            bWeide = False
                            cMsg = "Beide Weidewerte eintragen"
                        Else
                            bWeide = True
                        End If
                    Case "Weidestage"
                        If Daten.Weidetage > 0 AndAlso Daten.Weidestunden = 0 Then
                            bWeide = False
                            cMsg = "Beide Weidewerte eintragen"
                        Else
                            bWeide = True
                        End If
                End Select
                ' Raised on every query so controls bound to DatenOK refresh after each field
                ' check.
                OnPropertyChanged("DatenOK")
                Return cMsg
            End Get
        End Property
        Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
            Get
                ' No object-level error; all messages come per field.
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' Maps each group to a one-letter Gruppe code; Alle passes everything and any unlisted
        ''' value hides everything.
        ''' </summary>
        Private Class TierFilter
            Public Gattung As Tiergattungen
            Public Function Filter(item As Object) As Boolean
                Dim M As Tierarten.Tierart = TryCast(item, Tierarten.Tierart)

                Select Case Gattung
                    Case Tiergattungen.Alle
                        Return True
                    Case Tiergattungen.Andere
                        Return M.Gruppe = "E"
                    Case Tiergattungen.Geflügel
                        Return M.Gruppe = "G"
                    Case Tiergattungen.Pferde
                        Return M.Gruppe = "P"
                    Case Tiergattungen.Rinder
                        Return M.Gruppe = "R"
                    Case Tiergattungen.Schafe
                        Return M.Gruppe = "Z"
                    Case Tiergattungen.Schweine
                        Return M.Gruppe = "S"
                    Case Else
                        Return False
                End Select
            End Function
        End Class
        Private Class HaltungsformenFilter
            Public Property FormWert As Integer
            Public Function Filter(item As Object) As Boolean
                Dim S As StammdatenMaster.StammdatenElement = TryCast(item, StammdatenMaster.StammdatenElement)
                If S IsNot Nothing Then
                    For n As Integer = 0 To 4
                        ' Bit n of FormWert allows the element whose Id is n+1. For example,
                        ' FormWert 5 sets bits 0 and 2, so Ids 1 and 3 pass. Ids above 5 never
                        ' pass.
                        If CLng((2 ^ n)) And FormWert Then
                            If S.Id = (n + 1) Then Return True
                        End If
                    Next
                End If
                Return False
            End Function
        End Class

        Private TFitler As New TierFilter
        Private _Tiergattung As Tiergattungen = Tiergattungen.Alle
        Public Property Tiergattung As Tiergattungen
            Get
                Return _Tiergattung
            End Get
            Set(value As Tiergattungen)
                _Tiergattung = value
                TFitler.Gattung = value
                ' Reassigning the filter refreshes TierView with the new group stored in the
                ' shared filter object.
                TierView.Filter = AddressOf TFitler.Filter
            End Set
        End Property
    End Class
End Namespace
