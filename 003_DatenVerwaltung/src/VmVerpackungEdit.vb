' View model that exposes a Verpackung held in Daten for editing. It validates name, unit and
' quantity through IDataErrorInfo with the Prüfen helpers and combines the three results in
' DatenOK.
Imports Datenmodel
Imports Datenmodel.GrundDaten.Verpackungen
Imports Datenmodel.Stammdaten.Einheiten
Imports System.ComponentModel
Public Class VmVerpackungEdit
    Inherits ViewModellMaster
    Implements System.ComponentModel.IDataErrorInfo

    ''' <summary>
    ''' Offers only two units, looked up by the keys "kg" and "Stk."; Daten must be assigned before
    ''' any bound property is read.
    ''' </summary>
    Public Sub New()
        EinheitenListe = New List(Of Einheit)
        EinheitenListe.Add(DModell.Stammdaten.DosierEH.getEinheit("kg"))
        EinheitenListe.Add(DModell.Stammdaten.DosierEH.getEinheit("Stk."))
    End Sub

    Public Property Daten As Verpackung
    Public Property EinheitenListe As List(Of Einheit)
    Public Property Name As String
        Get
            Return Daten.Name
        End Get
        Set(value As String)
            Daten.Name = value
            OnPropertyChanged("Name")
        End Set
    End Property

    Public Property Einheit As Einheit
        Get
            Return Daten.DosierEH
        End Get
        Set(value As Einheit)
            Daten.DosierEH = value
            OnPropertyChanged("Einheit")
        End Set
    End Property

    Public Property Menge As Double?
        Get
            Return Daten.Menge
        End Get
        Set(value As Double?)
            Daten.Menge = value
        End Set
    End Property

    Dim bEH As Boolean
    Dim bMenge As Boolean
    Dim bName As Boolean
    Public ReadOnly Property DatenOK As Boolean
        Get
            Return bEH And bMenge And bName
        End Get
    End Property


    Public Default ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
        Get
            Dim result As String = ""

            Select Case columnName
                Case "Name"
                    ' Name needs at least three characters, a unit must be selected, and Menge is
                    ' required and above zero, so an empty Double? reports "Eingabe erforderlich".
                    bName = Prüfen.WertCheck(Name, result, 3)
                Case "Einheit"
                    bMenge = Prüfen.ObjektCheck(Einheit, result)
                Case "Menge"
                    bEH = Prüfen.WertCheck(Menge, result, 1, True)
            End Select

            ' DatenOK is true only once all three columns have passed, and it is announced again
            ' after each check.
            OnPropertyChanged("DatenOK")
            Return result
        End Get
    End Property

    Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
        Get
            ' An empty string means no object-level error beyond the per-column messages.
            Return ""

        End Get
    End Property


End Class
