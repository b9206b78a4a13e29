' Validates the livestock-density and nitrogen-deposition inputs of a balance tab, reading and
' writing both values directly on the bound year record. The IDataErrorInfo check stores a pass
' flag per field, raises DatenOK and asks Parent to recheck. DatenOK combines those flags and
' requires the density flag only for animal keepers. Year loading and tab activation do nothing
' here.
Imports Datenmodel.Stammdaten.StoffStromTypen

Imports System.ComponentModel

Namespace Bilanzen
Public Class VmStoffBasis
    Inherits BilanzDetailMaster
    Implements IDataErrorInfo

    ''' <summary>
    ''' Datenmodell-Jahreswerte 
    ''' </summary>
    Private _JahresWert As Datenmodel.GrundDaten.JahresWerte.Jahreswert
    ''' <summary>
    ''' Daten OK ?
    ''' </summary>
    Public Overrides ReadOnly Property DatenOK As Boolean
        Get
            ' bGV matters only for animal keepers, while bNdepo always counts. Each flag is set
            ' only when Item validates its column.
            Return bNdepo And If(Parent.IstTierhalter, bGV, True)
        End Get
    End Property
    ''' <summary>
    ''' Getter und Setter für alle Eingabewerte
    ''' </summary>
    Public Property JahresWert As Datenmodel.GrundDaten.JahresWerte.Jahreswert
        Get
            Return _JahresWert
        End Get
        Set(value As Datenmodel.GrundDaten.JahresWerte.Jahreswert)
            _JahresWert = value
            OnPropertyChanged("") ' every value shown is the new year's
        End Set
    End Property
    Public Property GVBesatz As Double
        Get
            ' Reads and writes go straight to JahresWert, so it must be assigned before the view
            ' binds.
            Return JahresWert.GVBesatz
        End Get
        Set(value As Double)
            JahresWert.GVBesatz = value
        End Set
    End Property
    Public Property NDeposition As Integer
        Get
            Return JahresWert.NDeposition
        End Get
        Set(value As Integer)
            JahresWert.NDeposition = value
        End Set
    End Property

    ''' <summary>
    ''' Checkdaten
    ''' </summary>
    Private bGV, bNdepo

    Default Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item

        Get
            Dim Text As String = ""
            Select Case columnName
                Case "GVBesatz"
                    bGV = Prüfen.WertCheck(GVBesatz, Text)
                Case "NDeposition"
                    ' Deposition may be left empty; density may not.
                    bNdepo = Prüfen.WertCheck(NDeposition, Text, LeerWerteErlaubt:=True)
            End Select
            OnPropertyChanged("DatenOK")
            Parent.DatenPrüfen()
            Return Text
        End Get
    End Property
    Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
        Get
            Return ""
        End Get
    End Property

    Public Overrides Sub JahreswerteEintragen(Jahr As Integer, halbJahr As Boolean)
    End Sub

    Public Overrides Sub TabAktivated()

    End Sub

    Public Overrides Function ItemCheck(columnName As String) As String
        ' Returns no message and runs no check, so calling it leaves bGV and bNdepo unchanged.
        Return ""
    End Function
End Class
End Namespace
