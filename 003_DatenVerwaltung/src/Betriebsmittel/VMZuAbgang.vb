' View model for editing one quantity movement (ZuAbgangMenge) that is either an incoming delivery
' or an outgoing hand-over. IstZugang decides which side of the record is the outside partner and
' which is the own Betrieb, sets the direction labels, and installs a PartnerFilter on PartnerView
' so only suitable partners are offered. Validation runs through the IDataErrorInfo indexer
' (Datum, Betrieb) and through ItemCheck (Menge); each sets a flag, and DatenOK combines them.
' Daten must be assigned before any bound property is read, and IstWD must be set before
' IstZugang, because the IstZugang setter copies IstWD into the filter.
Imports Datenmodel
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Betriebsmittel.ZuAbgaengeMengen

Namespace Betriebsmittel
Public Class VMZuAbgang
    Inherits ViewModellMaster
    Implements System.ComponentModel.IDataErrorInfo

    Public Property Daten As ZuAbgangMenge

    ''' <summary>
    ''' Decides whether the Betrieb check counts towards DatenOK.
    ''' </summary>
    Public Property ShowBetrieb As Boolean

    ''' <summary>
    ''' Opens a vmPartner window; nothing from it is read back here.
    ''' </summary>
    Public Sub OnPartner()
        Dim vm As New DatenVerwaltung.Betriebsdaten.vmPartner
        vm.Show()
    End Sub

    Private _IstZugang As Boolean
    ''' <summary>
    ''' Read only inside the IstZugang setter, so a later change reaches the partner filter only
    ''' when IstZugang is assigned again.
    ''' </summary>
    Public IstWD As Boolean
    ''' <summary>
    ''' Predicate for PartnerView. Items that are not a Betrieb, or whose Anzeigen is False, are
    ''' rejected. Otherwise one flag of the Betrieb decides: supplier plus WD uses Lieferant,
    ''' supplier without WD uses BetriebsmittelLieferant, receiver plus WD uses Abnehmer, and
    ''' receiver without WD uses BetriebsmittelAbnehmer.
    ''' </summary>
    Private Class PartnerFilter

        Public IstLieferant As Boolean
        Public IstWD As Boolean

        Public Function Filter(item As Object) As Boolean

            Dim oBetrieb As Datenmodel.GrundDaten.Betriebe.Betrieb = TryCast(item, Datenmodel.GrundDaten.Betriebe.Betrieb)
            If oBetrieb IsNot Nothing AndAlso oBetrieb.Anzeigen Then
                If IstLieferant Then
                    If IstWD Then
                        Return oBetrieb.Lieferant
                    Else
                        Return oBetrieb.BetriebsmittelLieferant
                    End If
                Else
                    If IstWD Then
                        Return oBetrieb.Abnehmer
                    Else
                        Return oBetrieb.BetriebsmittelAbnehmer
                    End If
                End If
            Else
                Return False
            End If

        End Function

    End Class

    Public Property IstZugang() As Boolean
        Get
            Return _IstZugang
        End Get
        Set(value As Boolean)
            _IstZugang = value
            PFilter.IstWD = IstWD
            If _IstZugang Then
                RichtungTXT = "Zugang"
                WegText = "Lieferant"
                PFilter.IstLieferant = True

            Else
                RichtungTXT = "Abgabe"
                WegText = "Abnehmer"
                PFilter.IstLieferant = False
            End If
            ' Assigning Filter makes the ListCollectionView re-evaluate all items, so the offered
            ' partners switch together with the direction.
            PartnerView.Filter = AddressOf PFilter.Filter

        End Set
    End Property


    ''' <summary>
    ''' Wraps the shared Betriebe collection in its own view, so the filter here does not affect
    ''' other views of that list.
    ''' </summary>
    Public Property PartnerView As New System.Windows.Data.ListCollectionView(DModell.Grunddaten.Betriebe.BetriebsListe.DataCollection)

    Private PFilter As New PartnerFilter()

    ''' <summary>
    ''' For a Zugang the partner is the supplier (Lieferant), and the own Betrieb is the receiver
    ''' (Aufnehmer). For an Abgabe the roles swap, so one pair of bindings serves both directions.
    ''' </summary>
    Public Property Partner As Datenmodel.GrundDaten.Betriebe.Betrieb
        Get
            If IstZugang Then
                Return Daten.Lieferant
            Else
                Return Daten.Aufnehmer
            End If
        End Get
        Set(value As Datenmodel.GrundDaten.Betriebe.Betrieb)
            If IstZugang Then
                Daten.Lieferant = value
            Else
                Daten.Aufnehmer = value
            End If
        End Set
    End Property

    Public Property Betrieb As Datenmodel.GrundDaten.Betriebe.Betrieb
        Get
            If IstZugang Then
                Return Daten.Aufnehmer
            Else
                Return Daten.Lieferant
            End If
        End Get
        Set(value As Datenmodel.GrundDaten.Betriebe.Betrieb)
            If IstZugang Then
                Daten.Aufnehmer = value
            Else
                Daten.Lieferant = value
            End If
        End Set
    End Property

    Public Property RichtungTXT As String

    Public Property WegText As String

    ''' <summary>
    ''' A Date left at its default has year 1; it is shown as Nothing so the date field appears
    ''' empty instead of showing 01.01.0001.
    ''' </summary>
    Public Property Datum As Date?
        Get
            If Daten.Datum.Year = 1 Then
                Return Nothing
            Else
                Return Daten.Datum
            End If
        End Get
        Set(value As Date?)
            ' Assigning Nothing stores the default Date (year 1), which reads back as empty.
            Daten.Datum = value.GetValueOrDefault()
        End Set
    End Property

    Public Property Mittel As BetriebsmittelElementMaster

    Public Property BetriebsView As System.Windows.Data.ListCollectionView

    Private bMenge As Boolean
    Private bBetrieb As Boolean
    Private bDatum As Boolean

    ''' <summary>
    ''' All flags start False, so DatenOK stays False until each relevant check has passed. For
    ''' example, with ShowBetrieb False, bMenge True and bDatum False, the result is False, whatever
    ''' bBetrieb holds.
    ''' </summary>
    Public ReadOnly Property DatenOK As Boolean
        Get
            If ShowBetrieb Then
                Return bBetrieb And bMenge And bDatum
            Else
                Return bMenge And bDatum
            End If
        End Get
    End Property

    ''' <summary>
    ''' Called by WPF binding validation for each bound property. Besides returning the message, it
    ''' updates the matching flag and raises a DatenOK change, so the dialog's OK state follows the
    ''' input.
    ''' </summary>
    Default ReadOnly Property Item(columnName As String) As String Implements System.ComponentModel.IDataErrorInfo.Item
        Get
            Dim Meldung As String = ""
            Select Case columnName
                Case "Datum"
                    ' Any date before 1 Jan 2000, including the unset year-1 default, counts as
                    ' not chosen.
                    If Daten.Datum < CDate("1.1.2000") Then
                        Meldung = "Datum wählen"
                        bDatum = False
                    Else
                        bDatum = True
                    End If


                Case "Betrieb"
                    ' Goes through the Betrieb property, so the field tested (Aufnehmer or
                    ' Lieferant) depends on IstZugang.
                    If Me.Betrieb IsNot Nothing Then
                        bBetrieb = True

                    Else
                        bBetrieb = False
                        Meldung = "Betrieb wählen"
                    End If

            End Select

            OnPropertyChanged("DatenOK")

            Return Meldung

        End Get
    End Property

    ''' <summary>
    ''' Separate check entry used for Menge. The message that Prüfen.WertCheck leaves in Meldung is
    ''' returned, and its Boolean result becomes bMenge.
    ''' </summary>
    Public Function ItemCheck(columnName As String) As String
        Dim Meldung As String = ""
        Select Case columnName

            Case "Menge"
                bMenge = Prüfen.WertCheck(Daten.Menge, Meldung, 0)

            Case "Betrieb"

        End Select

        OnPropertyChanged("DatenOK")

        Return Meldung

    End Function

    ''' <summary>
    ''' Always empty, so only the per-property messages from the indexer are reported.
    ''' </summary>
    Public ReadOnly Property [Error] As String Implements System.ComponentModel.IDataErrorInfo.Error
        Get
            Return ""
        End Get
    End Property

End Class
End Namespace
