' Validates a soil sample record for WPF through IDataErrorInfo and exposes some of its values for
' binding. Each call to the indexer checks one column, stores pass or fail in that column's flag
' and returns the message to show. DatenOK is the conjunction of all flags and is announced after
' every check. All flags start False, so DatenOK stays False until every column has been checked
' and passed. Daten must be assigned before any property or check is read, and Handerfassung
' decides whether the nutrient class fields are required.
Imports Datenmodel
Imports Datenmodel.GrundDaten.BodenProben
Namespace Boden
Public Class vmBodenProdeEdit
    Inherits ViewModellMaster
    Implements System.ComponentModel.IDataErrorInfo

    ''' <summary>
    ''' One flag per validated column; each is written only by its own case in Item.
    ''' </summary>
    Private bDatum As Boolean
    Private bName As Boolean
    Private bP As Boolean
    Private bK As Boolean
    Private bMG As Boolean
    Private bPH As Boolean
    Private bBoden As Boolean
    Private bPkl As Boolean
    Private bKkl As Boolean
    Private bMgkl As Boolean
    Private bCakl As Boolean

    Property Daten As BUWert

    Public ReadOnly Property DatenOK As Boolean
        Get
            Return bDatum And bName And bP And bK And bMG And bPH And bBoden And bPkl And bKkl And bMgkl And bCakl
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal columnName As String) As String Implements System.ComponentModel.IDataErrorInfo.Item
        Get
            Dim Fehler As String = ""
            ' An unknown column name changes no flag and returns an empty message.
            Select Case columnName
                Case "Datum"
                    If Datum.HasValue Then
                        bDatum = True
                    Else
                        bDatum = False
                        Fehler = "Wert eintragen"
                    End If
                Case "PGehalt"
                    ' The checks read Daten directly, not the PGehalt, KGehalt and MgGehalt
                    ' wrappers, which hold the same values.
                    bP = Prüfen.WertCheck(Daten.P2O5Gehalt, Fehler, 0, True, False, Nothing, 0, False)
                Case "KGehalt"
                    bK = Prüfen.WertCheck(Daten.K2OGehalt, Fehler, 0, True, False, Nothing, 0, False)
                Case "MgGehalt"
                    bMG = Prüfen.WertCheck(Daten.MgGehalt, Fehler, 0, True, False, Nothing, 0, False)
                Case "Name"
                    ' Name passes 3 where the numeric checks pass 0, and the pH check passes 15
                    ' where they pass Nothing; the other arguments match.
                    bName = Prüfen.WertCheck(Daten.Name, Fehler, 3, False, False, Nothing, 0, False)

                Case "pHWert"
                    bPH = Prüfen.WertCheck(Daten.pHWert, Fehler, 0, True, False, 15, 0, False)

                Case "Bodenart"
                    If Daten.Bodenart Is Nothing Then
                        bBoden = False
                        Fehler = "Eintrag wählen"
                    Else
                        bBoden = True
                    End If

                Case "PKlasse"
                    ' Class fields are required only for manual entry; otherwise their flag passes
                    ' even when the class is empty.
                    If Handerfassung AndAlso Daten.PKlasse Is Nothing Then
                        bPkl = False
                        Fehler = "Eintrag wählen"
                    Else
                        bPkl = True
                    End If

                Case "KKlasse"
                    If Handerfassung AndAlso Daten.KKlasse Is Nothing Then
                        bKkl = False
                        Fehler = "Eintrag wählen"
                    Else
                        bKkl = True
                    End If

                Case "MgKlasse"
                    If Handerfassung AndAlso Daten.MgKlasse Is Nothing Then
                        bMgkl = False
                        Fehler = "Eintrag wählen"
                    Else
                        bMgkl = True
                    End If

                Case "CaKlasse"
                    If Handerfassung AndAlso Daten.CaKlasse Is Nothing Then
                        bCakl = False
                        Fehler = "Eintrag wählen"
                    Else
                        bCakl = True
                    End If
            End Select
            ' Raised after every check so anything bound to DatenOK re-reads it once a column
            ' changes state.
            OnPropertyChanged("DatenOK")
            Return Fehler
        End Get
    End Property

    Public Property Datum As Date?
        Get
            ' A Date with zero ticks is the unset default, so it is shown as empty and makes the
            ' "Datum" check fail.
            If Daten.Datum.Ticks = 0 Then
                Return New Nullable(Of Date)
            Else
                Return Daten.Datum
            End If

        End Get
        Set(value As Date?)
            ' Clearing the field in the view is ignored and the previous date stays in Daten.
            If value.HasValue Then
                Daten.Datum = value.Value
            End If

        End Set
    End Property

    Public ReadOnly Property [Error] As String Implements System.ComponentModel.IDataErrorInfo.Error
        Get
            ' No object-level error is reported; only per-column messages from Item are used.
            Return Nothing
        End Get
    End Property
    Public Property Handerfassung As Boolean

    ''' <summary>
    ''' Wraps Daten.Bodenart; the "Bodenart" check reads the same value.
    ''' </summary>
    Public Property BodenArag As Stammdaten.Bodenarten.Bodenart
        Get
            Return Daten.Bodenart
        End Get
        Set(value As Stammdaten.Bodenarten.Bodenart)
            Daten.Bodenart = value
        End Set
    End Property
    Public Property PGehalt As Double
        Get
            Return Daten.P2O5Gehalt
        End Get
        Set(value As Double)
            Daten.P2O5Gehalt = value
        End Set
    End Property
    Public Property KGehalt As Double
        Get
            Return Daten.K2OGehalt
        End Get
        Set(value As Double)
            Daten.K2OGehalt = value
        End Set
    End Property
    Public Property MgGehalt As Double
        Get
            Return Daten.MgGehalt
        End Get
        Set(value As Double)
            Daten.MgGehalt = value
        End Set
    End Property
    ''' <summary>
    ''' Lets callers run a single column check by name, which also updates its flag and DatenOK.
    ''' </summary>
    Public Function ItemCheck(ByVal columnName As String) As String
        Return Item(columnName)
    End Function


End Class
End Namespace
