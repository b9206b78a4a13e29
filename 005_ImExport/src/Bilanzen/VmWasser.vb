' Edits the water amounts for biogas and for slurry on one Jahreswert that the caller supplies
' through JahresWert, because JahreswerteEintragen does nothing here. The indexer checks each
' amount only when it applies to the parent's setup and keeps the result in bBGas or bGülle.
' DatenOK combines those two flags with the parent's flags.
Imports System.ComponentModel
Imports Datenmodel.GrundDaten

Namespace Bilanzen
Public Class VmWasser : Inherits BilanzDetailMaster : Implements IDataErrorInfo

    Private bGülle As Boolean
    Private bBGas As Boolean
    Public Overrides ReadOnly Property DatenOK As Boolean
        Get
            ' The slurry part passes when the setup is biogas-only or keeps no animals; otherwise
            ' it needs bGülle. The biogas part needs bBGas only when BioGas is set. Example:
            ' IstTierhalter True, BioGas False and NurBioGas False give DatenOK = bGülle.
            Return (Parent.NurBioGas OrElse If(Parent.IstTierhalter, bGülle, True)) And (If(Parent.BioGas, bBGas, True))
        End Get
    End Property

    Public Sub New()
        MyBase.New
    End Sub
    Public Overrides Sub JahreswerteEintragen(Jahr As Integer, Halbjahr As Boolean)

    End Sub

    Public Property JahresWert As Datenmodel.GrundDaten.JahresWerte.Jahreswert
        Get
            Return _JahresWert
        End Get
        Set(value As Datenmodel.GrundDaten.JahresWerte.Jahreswert)
            _JahresWert = value
            OnPropertyChanged("") ' every value shown is the new year's
        End Set
    End Property

    ''' <summary>
    ''' JahresWert must be set before these are read or written, and they raise no change
    ''' notification of their own.
    ''' </summary>
    Public Property WasserBG As Double
        Get
            Return JahresWert.WasserBiogas
        End Get
        Set(value As Double)
            JahresWert.WasserBiogas = value
        End Set
    End Property
    Public Property WasserGülle As Double
        Get
            Return JahresWert.WasserGuelle
        End Get
        Set(value As Double)
            JahresWert.WasserGuelle = value
        End Set
    End Property

    Default Public ReadOnly Property Item(ByVal columnName As String) As String Implements System.ComponentModel.IDataErrorInfo.Item
        Get
            Dim Result As String = ""
            Select Case columnName
                Case "WasserBG"
                    ' When a value does not apply, the method returns early, so for that column
                    ' DatenOK is not raised, Parent.DatenPrüfen is not called and the flag keeps
                    ' its last value.
                    If Parent.BioGas Then
                        bBGas = Prüfen.WertCheck(WasserBG, Result, 0, True, False)
                    Else
                        Return ""
                    End If
                Case "WasserGülle"
                    If Parent.NurBioGas Then
                        Return ""
                    Else
                        bGülle = Prüfen.WertCheck(WasserGülle, Result, 0, False, False)
                    End If
            End Select
            OnPropertyChanged("DatenOK")
            Parent.DatenPrüfen()
            Return Result
        End Get
    End Property

    Public ReadOnly Property Error1 As String Implements System.ComponentModel.IDataErrorInfo.Error
        Get
            Return ""
        End Get
    End Property

    Public Overrides Sub TabAktivated()

    End Sub

    Private _JahresWert As Datenmodel.GrundDaten.JahresWerte.Jahreswert
    Public Overrides Function ItemCheck(columnName As String) As String
        Return Item(columnName)
    End Function
End Class
End Namespace
