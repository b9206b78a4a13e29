' Backs a dialog that chooses a material and a TS value for one movement entry, EditedBewegung,
' writing each choice straight into that object. Validation runs through IDataErrorInfo and
' ItemCheck. Each check sets a flag, and DatenOK combines the two flags. The ZeigeNaWaRo switch
' decides which material types the private filter lets into MaterialView.
Imports System.ComponentModel
Imports System.Windows.Data

Namespace Biogas
Public Class vmMaterialWahl : Inherits ViewModellMaster
    Implements IDataErrorInfo

    Public Property MaterialView As ListCollectionView = New ListCollectionView(DModell.Betriebsmittel.Wirtschftsduenger.WDListe.DataCollection)

    Public Property EditedBewegung As Datenmodel.Betriebsmittel.WDZuAbgaengeMengen.WdZuAbgangMenge
    ''' <summary>
    ''' Reads and writes EditedBewegung.Mittel directly, so EditedBewegung must be assigned before
    ''' any binding touches this property.
    ''' </summary>
    Public Property AktuellesMaterial As Datenmodel.Betriebsmittel.WirtschaftsDuenger
        Get
            Return EditedBewegung.Mittel
        End Get
        Set(value As Datenmodel.Betriebsmittel.WirtschaftsDuenger)
            EditedBewegung.Mittel = value
            ' value may be Nothing when the selection is cleared. The material's TS is copied to
            ' OrginalTS so the binding can show it next to the edited TS.
            If value IsNot Nothing Then
                OrginalTS = value.TS
            Else
                OrginalTS = Nothing
            End If
            OnPropertyChanged("AktuellesMaterial")
            OnPropertyChanged("OrginalTS")
        End Set
    End Property
    ''' <summary>
    ''' Shows the nullable EditedBewegung.TS as text, with no value shown as "". Text that IsNumeric
    ''' rejects, such as "abc", stores Nothing instead of producing a validation message.
    ''' </summary>
    Public Property TS As String
        Get
            If EditedBewegung.TS.HasValue Then
                Return EditedBewegung.TS.Value
            Else
                Return ""
            End If
        End Get
        Set(value As String)
            If IsNumeric(value) Then
                EditedBewegung.TS = CDbl(value)
            Else
                EditedBewegung.TS = Nothing
            End If
        End Set
    End Property




    Public Property OrginalTS As Double?
    Dim bMittel As Boolean
    Dim bMenge As Boolean

    ''' <summary>
    ''' The indexer never calls this, so bMenge changes only when ItemCheck("Menge") runs, and
    ''' DatenOK stays False until then.
    ''' </summary>
    Public Function ItemCheck(ByVal columnName As String) As String
        Dim Meldung As String = ""
        Select Case columnName
            Case "Menge"
                bMenge = Prüfen.WertCheck(EditedBewegung.Menge, Meldung, 1, True, False, Nothing, 0, False)
        End Select
        OnPropertyChanged("DatenOK")
        Return Meldung
    End Function

    ''' <summary>
    ''' Only AktuellesMaterial is checked here; other names return "" and leave both flags
    ''' untouched, while DatenOK is re-announced after every call.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal columnName As String) As String Implements IDataErrorInfo.Item
        Get
            Dim Meldung As String = ""
            Select Case columnName
                Case "AktuellesMaterial"
                    If AktuellesMaterial Is Nothing Then
                        bMittel = False
                        Meldung = "Eintrag wählen"
                    Else
                        bMittel = True
                    End If
            End Select
            OnPropertyChanged("DatenOK")
            Return Meldung
        End Get
    End Property

    Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
        Get
            Return ""
        End Get
    End Property


    ''' <summary>
    ''' Both flags start False, so this is True only when the latest material check and the latest
    ''' Menge check both succeeded.
    ''' </summary>
    Public ReadOnly Property DatenOK As Boolean
        Get
            Return bMittel And bMenge
        End Get

    End Property

    Friend Sub FiltereMaterial()
        MaterialView.Filter = New Predicate(Of Object)(AddressOf MaterialFilter.Filter)
    End Sub

    Private MaterialFilter As MaterialienFilter = New MaterialienFilter

    ''' <summary>
    ''' Reassigning the predicate refreshes MaterialView; the view is filtered only once
    ''' FiltereMaterial has run.
    ''' </summary>
    Public Property ZeigeNaWaRo As Boolean
        Set(value As Boolean)
            _ZeigeNaWaRo = value
            MaterialFilter.NaWaRo = value
            FiltereMaterial()
        End Set
        Get
            Return _ZeigeNaWaRo
        End Get
    End Property
    Dim _ZeigeNaWaRo As Boolean

    Private Class MaterialienFilter
        Public NaWaRo As Boolean

        ''' <summary>
        ''' With NaWaRo only type Id -999 passes. Otherwise Id 0 passes regardless of Anzeigen,
        ''' while 1, 2, 5, 6 and 99 need Anzeigen True. For example, a hidden Id 5 gives False and a
        ''' hidden Id 0 gives True.
        ''' </summary>
        Public Function Filter(item As Object) As Boolean
            Dim wd = TryCast(item, Datenmodel.Betriebsmittel.WirtschaftsDuenger)
            If wd IsNot Nothing Then
                If NaWaRo Then
                    Return wd.WirtschaftsduengerTyp.Id = -999
                Else
                    Return wd.WirtschaftsduengerTyp.Id = 0 OrElse (wd.Anzeigen AndAlso ((wd.WirtschaftsduengerTyp.Id = 1) Or (wd.WirtschaftsduengerTyp.Id = 2) Or (wd.WirtschaftsduengerTyp.Id = 5) Or (wd.WirtschaftsduengerTyp.Id = 6) Or (wd.WirtschaftsduengerTyp.Id = 99)))

                End If

            Else
                Return False

            End If

        End Function
    End Class
End Class
End Namespace
