' View model behind the edit form for a single Betrieb (operation). Assigning Daten wires the
' record to the form. It links the contact back to this model, reapplies the visibility flags of
' the Betrieb type and builds a filtered view of the operation's numbers. Anrede and BetriebTyp
' switch which fields the form shows and raise the change notifications for them. OnNummerEdit and
' OnNummerDelete edit the number list through a dialog or by flagging entries. ItemCheck stores
' one validity flag per contact field, and DatenOK combines those flags. Daten must be set before
' any other property is read, since almost all of them dereference it.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Betriebe
Imports Datenmodel.GrundDaten.BetriebsNummern
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stammdaten.StammdatenMaster

Namespace Betriebsdaten
    Public Class VMBetrieb
        Inherits ViewModellMaster
        Implements IDataErrorInfo


    ''' <summary>
    ''' One filter instance is shared by every rebuild of NummernView, so NummernFiltern can
    ''' reattach it at any time.
    ''' </summary>
    Private NrFilter As New NummernFilter

    Public Property Anreden As New List(Of String) From {"", "Herr", "Frau", "Firma"}

        Public ReadOnly Property EnumLaender() As IEnumerable(Of LaenderEnum)
            Get
                Return [Enum].GetValues(GetType(LaenderEnum)).Cast(Of LaenderEnum)
            End Get
        End Property

        Public Property Daten As Betrieb
            Get
                Return _Daten
            End Get
            Set(value As Betrieb)
                _Daten = value
                ' Points the contact back at this model before any binding touches it.
                Daten.Kontakt.ViewModell = Me
                ' Routes the stored type through the BetriebTyp setter so the Zeige flags match
                ' the newly loaded record.
                BetriebTyp = Daten.BetriebsTyp
                ' A new view is built on every assignment, so a previous Betrieb's numbers never
                ' remain visible.
                NummernView = New ListCollectionView(Daten.Betriebsnummern.DataCollection)
                NummernFiltern()
            End Set
        End Property

        Private Sub NummernFiltern()
            ' Reassigning Filter makes the ListCollectionView evaluate every item again, so
            ' entries whose Anzeigen changed appear or disappear.
            NummernView.Filter = New Predicate(Of Object)(AddressOf NrFilter.Filter)
        End Sub

        Private Class NummernFilter
            Public Function Filter(item As Object) As Boolean
                Dim Daten As BetriebsNummer = TryCast(item, BetriebsNummer)
                If Daten Is Nothing Then Return False
                ' Non-BetriebsNummer items are hidden; the rest show only while Anzeigen is True.
                Return Daten.Anzeigen
            End Function


        End Class
    Public Property BetriebTypen As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' Built in the field initializer, so DModell's employee list must already be loaded when this
    ''' model is constructed.
    ''' </summary>
    Public Property BetriebsleiterView As New ListCollectionView(DModell.Grunddaten.Mitarbeiter.MitarbeiterListe.DataCollection)


    Public Sub New()
        Dim MFil As New MitarbeiterFilter
        BetriebsleiterView.Filter = New Predicate(Of Object)(AddressOf MFil.Filter)


    End Sub

    Private Class MitarbeiterFilter
            Public Function Filter(item As Object) As Boolean
                Dim Daten As Mitarbeitende.Mitarbeiter = TryCast(item, Mitarbeitende.Mitarbeiter)
                If Daten Is Nothing Then Return False
                ' Keeps only visible employees whose function has Id 1.
                Return Daten.Anzeigen AndAlso Daten.MitarbeiterFunktion.Id = 1
            End Function


        End Class
        Public Property BNummer As String
            Get
                ' Shown as Ortsnummer, a space, then LfdNr.
                Return Daten.Ortsnummer & " " & Daten.LfdNr
            End Get
            Set(value As String)
                ' Spaces are removed first, so "123456 78" becomes "12345678", giving Ortsnummer
                ' "123456" and LfdNr "78". Input shorter than six characters throws in Substring
                ' before any assignment and leaves both parts unchanged. Exactly six characters
                ' give an empty LfdNr.
                Dim Nr As String = value.Replace(" ", "")
                Try
                    Daten.Ortsnummer = Nr.Substring(0, 6)
                    Daten.LfdNr = Nr.Substring(6)
                Catch ex As Exception

                End Try

            End Set
        End Property

        Public Property ZeigeVorname As Boolean

        Public Property VornameGridWidth As GridLength
        Public Property Anrede As String
            Get
                Return Daten.Kontakt.Anrede
            End Get
            Set(value As String)
                Daten.Kontakt.Anrede = value
                ' An empty Anrede or "Firma" means no first name, so the Vorname column collapses
                ' to zero width and any stored Vorname is cleared. Any other value restores a
                ' star-sized column.
                If value = "" Or value = "Firma" Then
                    ZeigeVorname = False
                    VornameGridWidth = New GridLength(0)
                    Daten.Kontakt.Vorname = Nothing
                Else
                    ZeigeVorname = True
                    VornameGridWidth = New GridLength(1, GridUnitType.Star)
                End If
                OnPropertyChanged("ZeigeVorname")
                OnPropertyChanged("VornameGridWidth")
                ' Raising Vorname makes the form re-read the field, and it also re-runs its
                ' validation.
                OnPropertyChanged("Vorname")
            End Set
        End Property

        Public Property ZeigeUNr As Boolean = True
        Public Property ZeigeBiogasNr As Boolean
        Public Property ZeigeBioDaten As Boolean
        Public Property BetriebTyp As StammdatenElement
            Get
                Return Daten.BetriebsTyp
            End Get
            Set(value As StammdatenElement)
            Daten.BetriebsTyp = value
            ' All three flags are reset first, so a type change never keeps flags from the
            ' previous type. A Nothing value leaves only UNr visible.
            ZeigeBioDaten = False
            ZeigeBiogasNr = False
            ZeigeUNr = True
            If value IsNot Nothing Then
                Select Case value.Id
                    Case 2
                        ZeigeBioDaten = True
                    Case 10
                        ' Type Id 10 swaps the UNr field for the Biogas number; Id 2 only adds the
                        ' bio data.
                        ZeigeBiogasNr = True
                        ZeigeUNr = False
                End Select
            End If
            OnPropertyChanged("ZeigeUNr")
            OnPropertyChanged("ZeigeBioDaten")
            OnPropertyChanged("ZeigeBiogasNr")
        End Set
        End Property

        Public Property BLand As LaenderEnum
            Get
                Return Daten.BLand
            End Get
            Set(value As LaenderEnum)
                Daten.BLand = value
                ' LZahl exposes the same BLand value as an Integer, so it must be refreshed
                ' whenever BLand changes.
                OnPropertyChanged("LZahl")
            End Set
        End Property

        Public Property LZahl As Integer
            Get
            Return Daten.BLand
        End Get

            Set(value As Integer)

            End Set

    End Property


    ''' <summary>
    ''' The number currently selected in NummernView; OnNummerEdit (when not new) and OnNummerDelete
    ''' act on it.
    ''' </summary>
    Public Property AktuelleNummer As BetriebsNummer
        ''' <summary>
        ''' A new number gets its parent collection, the Betrieb being edited here and a
        ''' fresh Id. An existing number is edited through AktuelleNummer.Clone, and nothing is
        ''' stored unless the dialog returns True.
        ''' </summary>
        Public Sub OnNummerEdit(Neu As Boolean)
            Dim __VmBetriebsNummer As New VmBetriebsNummer
            If Neu Then
                __VmBetriebsNummer.Daten = New BetriebsNummer(DModell.Grunddaten.BetriebsNummern)
                __VmBetriebsNummer.Daten.Betrieb = Daten
                __VmBetriebsNummer.Daten.CreateNewId()

            Else
                __VmBetriebsNummer.Daten = AktuelleNummer.Clone(Nothing)
            End If
            Dim NummerEdit As New fwpBetriebsnummer
            NummerEdit.DataContext = __VmBetriebsNummer
            If NummerEdit.ShowDialog = True Then
                ' Removing and re-adding under the same Id replaces the original entry with the
                ' edited clone; a new number is simply added.
                If Daten.Betriebsnummern.ContainsKey(__VmBetriebsNummer.Daten.Id) Then Daten.Betriebsnummern.Remove(__VmBetriebsNummer.Daten.Id)
                Daten.Betriebsnummern(__VmBetriebsNummer.Daten.Id) = __VmBetriebsNummer.Daten
            End If
        End Sub

        Public Sub OnNummerDelete()
            If AktuelleNummer Is Nothing Then Exit Sub
            ' The number is only flagged as deleted when Rückfrage returns True.
            If Rückfrage(Nothing, "") Then
                AktuelleNummer.geloescht = True
                ' Reapplies the filter so the flagged number is evaluated again and can drop out
                ' of the list.
                NummernFiltern()
            End If
        End Sub


        Public ReadOnly Property DatenOK As Boolean

        Get
                ' Each flag is only set by ItemCheck for its column, so DatenOK stays False until
                ' all six fields have been checked.
                Return bVName And bName And bStra And bOrt And bPLZ And bFon
            End Get
        End Property

        Dim bVName, bName, bStra, bOrt, bPLZ, bFon
        Public Property NummernView As ListCollectionView

        Public Function ItemCheck(columnName As String) As String
            Dim FehlerText As String = ""
            Select Case columnName
                Case "Vorname"
                    ' A hidden first name counts as valid.
                    If ZeigeVorname Then bVName = WertCheck(Daten.Kontakt.Vorname, FehlerText, 0, False, False, Nothing, 0, False) Else bVName = True
                Case "Name"
                    bName = WertCheck(Daten.Kontakt.Name, FehlerText, 0, False, False, Nothing, 0, False)
                Case "Strasse"
                    bStra = WertCheck(Daten.Kontakt.Strasse, FehlerText, 0, False, False, Nothing, 0, False)
                Case "PLZ"
                    bPLZ = WertCheck(Daten.Kontakt.PLZ, FehlerText, 0, False, False, Nothing, 0, False)
                Case "Ort"
                    bOrt = WertCheck(Daten.Kontakt.Ort, FehlerText, 0, False, False, Nothing, 0, False)
                Case "Telefon"
                    bFon = WertCheck(Daten.Kontakt.Telefon, FehlerText, 0, False, False, Nothing, 0, False)
            End Select
            ' Every check raises DatenOK, so a control bound to it updates after each field.
            OnPropertyChanged("DatenOK")
            Return FehlerText
        End Function
        Default Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
            Get
        Dim FehlerText As String = ""


                ' Reports an empty error text for every column and only raises the DatenOK change.
                OnPropertyChanged("DatenOK")
                Return FehlerText
            End Get
        End Property

        Private _Daten As Betrieb

        Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
            Get
                ' No object-level error text is reported; errors are given per column only.
                Return Nothing
            End Get
        End Property
    End Class
End Namespace
