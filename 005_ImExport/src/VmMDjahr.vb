' A view model for one year of a fertiliser's quantity balance. It collects inputs (purchase and
' start stock) and outputs (yearly spreading, handed-over amounts and an optional partner-farm
' share). Bewerten turns these into a supply quote, a stock balance, a MengenWerte class, a hint
' text and visibility flags. The GridLength properties collapse grid rows whose values are absent.
' EigenMenge is a text front for EigeneMenge and notifies the properties derived from it.
Imports System.Windows

Namespace Bilanzen : Public Class VmMDjahr : Inherits ViewModelMaster
    Public Enum MengenWerte As Integer
        NichtAssigniert
        ZugangZuwenig
        ZugangGleich
        Zugangausreichend
        NurZugang
        NurAusbringung
    End Enum
    Public Event ZustandGeändert()


    Public Property Mengenwert As MengenWerte
    Property EigeneMenge As Double?
    Property Quote As Double?
    Property AusbringMengeKultur As Double?
    Property ZukaufMenge As Double?
    Property AbgabeMenge As Double?
    Property Duenger As Datenmodel.Betriebsmittel.BetriebsmittelElementMaster
    Property StartMenge As Double?
    Property AusbringMengeJahr As Double?
    Property AusbringungPartnerBetrieb As Double?
    Public Property ZugangGleichAusbringung As Boolean
        Get
            Return _ZugangGleichAusbringung
        End Get
        Set(value As Boolean)
            _ZugangGleichAusbringung = value
            OnPropertyChanged("ZugangGleichAusbringung")
            ' Raised after the change notification so that listeners can re-evaluate the whole
            ' state.
            RaiseEvent ZustandGeändert()
        End Set
    End Property
    Property ZGAvisible As Boolean
    Property HinweisVisible As Boolean
    Property ErfassenButtonVisible As Boolean
    Property Hinweistext As String
    Property StoSaldo As Double?
    Property HalbJahr As Boolean
    Dim _ZugangGleichAusbringung As Boolean

    Public Property QuoteTXT As String
        Get
            ' For example, Quote 99.5 shows as "99.5  %". The setter discards any input.
            If Quote.HasValue Then Return Quote & "  %" Else Return ""
        End Get
        Set(value As String)
            'ignore
        End Set
    End Property

    Public Property EigenMenge As String
        Get
            If EigeneMenge.HasValue Then
                Return EigeneMenge.Value
            Else
                Return ""
            End If
        End Get
        Set(value As String)
            ' Non-numeric text clears the amount. AusMenge and EigenausHeight depend on
            ' EigeneMenge, so they are notified too.
            If IsNumeric(value) Then EigeneMenge = value Else EigeneMenge = Nothing
            OnPropertyChanged("EigeneMenge")
            OnPropertyChanged("AusMenge")
            OnPropertyChanged("EigenausHeight")
        End Set
    End Property

    Friend Function Bewerten() As Boolean
        ' An input counts when ZukaufMenge has any value, even 0, or when StartMenge is positive.
        If ZukaufMenge.HasValue OrElse (StartMenge.HasValue AndAlso StartMenge.Value > 0) Then
            HinweisVisible = True
            If AusbringMengeJahr.HasValue Then
                Dim zukauf As Double = If(ZukaufMenge, 0)
                Dim ausbring As Double = AusbringMengeJahr
                If StartMenge.HasValue Then zukauf += StartMenge.Value
                If AbgabeMenge.HasValue Then ausbring += AbgabeMenge.Value
                ' The partner farm's spreading is added only when storage is not kept per single
                ' farm.
                If Not DModell.AktuelleSettings.MDLagerEinzelbetrieb AndAlso AusbringungPartnerBetrieb.HasValue Then ausbring += AusbringungPartnerBetrieb.Value
                ' For example, purchase 90, start 10, yearly spreading 80 and handed over 20 give
                ' 100 / 100 * 100 = 100, which is classed as sufficient.
                Quote = Math.Round(zukauf / ausbring * 100, 1)
                ' CInt rounds half to even, so a difference of 2.5 becomes 2.
                StoSaldo = CInt(zukauf - ausbring)
                ' The quote must exceed 98, so exactly 98.0 is still classed as too little supply.
                If Quote > 98 Then
                    Mengenwert = MengenWerte.Zugangausreichend
                    Hinweistext = "Daten OK"
                Else
                    Mengenwert = MengenWerte.ZugangZuwenig
                    Hinweistext = "Zugang zu gering"
                    ErfassenButtonVisible = True
                End If
            Else
                Mengenwert = MengenWerte.NurZugang
                Hinweistext = "Nur Zugang"
                StoSaldo = Nothing
            End If
            Return True
        Else
            Hinweistext = ""
            Mengenwert = MengenWerte.NurAusbringung
            ZGAvisible = True
            StoSaldo = Nothing
            ' False is returned only when there is no input and no spreading amount of either
            ' kind.
            If Not AusbringMengeKultur.HasValue AndAlso Not AusbringMengeJahr.HasValue Then Return False
            Return True
        End If
    End Function

    Public ReadOnly Property AbgabeHeight As GridLength
        Get
            ' A star height shows the row and a zero height collapses it. The other Height
            ' properties follow the same pattern.
            If AbgabeMenge.HasValue Then Return New GridLength(1, GridUnitType.Star) Else Return New GridLength(0)
        End Get
    End Property

    Public ReadOnly Property ZukaufHeight As GridLength
        Get
            If ZukaufMenge.HasValue Then Return New GridLength(1, GridUnitType.Star) Else Return New GridLength(0)
        End Get
    End Property

    Public ReadOnly Property AusbringHeight As GridLength
        Get
            If AusbringMengeKultur.HasValue Then Return New GridLength(1, GridUnitType.Star) Else Return New GridLength(0)
        End Get
    End Property

    Public ReadOnly Property StartHeight As GridLength
        Get
            ' The start row is shown only for a positive start stock.
            If StartMenge AndAlso StartMenge > 0 Then Return New GridLength(1, GridUnitType.Star) Else Return New GridLength(0)
        End Get
    End Property

    Public ReadOnly Property EigenausHeight As GridLength
        Get
            If EigeneMenge.HasValue Then Return New GridLength(1, GridUnitType.Star) Else Return New GridLength(0)
        End Get
    End Property

    Public ReadOnly Property AusMenge As Double?
        Get
            ' The own amount takes precedence over the crop's spreading amount.
            If EigeneMenge.HasValue Then Return EigeneMenge
            If AusbringMengeKultur.HasValue Then Return AusbringMengeKultur
            Return Nothing
        End Get
    End Property

End Class
End Namespace
