' Holds the nutrient amounts from the Wd, Md and Weide sources for one record. From them it
' derives totals, balances against the demand in BedarfsWert, signed display texts and highlight
' brushes or colour names. The balance getters call the demand getters (PBedarf, KBedarf,
' MgBedarf), which choose between demand and removal values by a settings flag captured at
' construction. The text and colour getters call the balance getters in turn, so every value is
' recomputed on each read and nothing is cached. A missing BedarfsWert makes most balances fall
' back to placeholder strings rather than numbers.
Imports System.Windows.Media

Namespace GrundDaten
    Public Class DuengeInformationen

        Public Property WdNges As Double
        Public Property WdNver As Double
        Public Property WdP As Double
        Public Property WdK As Double
        Public Property WdMg As Double

        Public Property MdN As Double
        Public Property MdNwirk As Double
        Public Property MdP As Double
        Public Property MdK As Double
        Public Property MdMg As Double
        Public Property MdS As Double
        Public Property MdB As Double
        Public Property MdZn As Double
        Public Property MdMn As Double

        Public Property WeideNges As Double
        Public Property WeideNver As Double
        Public Property WeideP As Double
        Public Property WeideK As Double
        Public Property WeideMg As Double


        Public Property BedarfsWert As DungBedarfswerte.DuengeBedarf
        ''' <summary>
        ''' Read once when the instance is constructed, so later changes to the setting do not
        ''' affect existing objects; Daten.Instance and its settings must already exist by then.
        ''' </summary>
        Private AbfuhrStattEntzug As Boolean = Daten.Instance.AktuelleSettings.AbfuhrAnstattEnzug

        Public ReadOnly Property AbfuhrAnstattEntzug As Boolean
            Get
                Return AbfuhrStattEntzug
            End Get
        End Property

        ''' <summary>
        ''' Totals leave out the Weide amounts, unlike the balances below, and for N they add the
        ''' Nver and Nwirk variants. Math.Round uses banker's rounding by default, so 140.5 becomes
        ''' 140 and 141.5 becomes 142.
        ''' </summary>
        Public ReadOnly Property SummeN As Integer
            Get
                Return Math.Round(Me.WdNver + Me.MdNwirk, 0)
            End Get
        End Property

        Public ReadOnly Property SummeP As Integer
            Get
                Return Math.Round(Me.WdP + Me.MdP, 0)
            End Get
        End Property

        Public ReadOnly Property SummeK As Integer
            Get
                Return Math.Round(Me.WdK + Me.MdK, 0)
            End Get
        End Property

        Public ReadOnly Property SummeMg As Integer
            Get
                Return Math.Round(Me.WdMg + Me.MdMg, 0)
            End Get
        End Property

#Region "Saldo- Begütungen"


        ''' <summary>
        ''' Yields supply minus N demand as text, so a surplus is positive. Without an N demand it
        ''' yields the rounded total supply if positive, else "-". Example: demand 150 and supply
        ''' 100 + 30.4 + 10 rounding to 140 give 150 - 140 = 10, negated to -10, a shortfall of 10.
        ''' </summary>
        Public ReadOnly Property NVersorgung As String
            Get
                If Me.BedarfsWert?.NBedarf IsNot Nothing Then
                    Dim Wert As Double? = Me.BedarfsWert.NBedarf - Math.Round(Me.WdNver + Me.MdNwirk + Me.WeideNver, 0)
                    Wert *= -1
                    ' The Double? converts implicitly to String here, giving integral text such as
                    ' "-10" that NSaldo can parse as an Integer.
                    Return Wert
                Else
                    Dim Wert As Double = Math.Round(Me.WdNver + Me.MdNwirk + Me.WeideNver, 0)
                    If Wert > 0 Then
                        Return Wert
                    Else
                        Return "-"
                    End If
                End If
            End Get
        End Property


        ''' <summary>
        ''' The value is always derived from NVersorgung; the setter discards anything assigned.
        ''' </summary>
        Public Property NSaldo As String
            Get
                Dim n As String = NVersorgung
                If IsNumeric(n) Then
                    Dim Wert As Integer = Integer.Parse(n)
                    ' Flips the sign for display: a surplus gets "-" and a shortfall or zero gets
                    ' "+", so -10 becomes "+10". Without a demand, a plain supply total of 140
                    ' shows as "-140".
                    Return $"{If(Wert > 0, "-", "+")}{Math.Abs(Wert)}"
                Else
                    Return n
                End If
            End Get
            Set(value As String)

            End Set
        End Property

        Public ReadOnly Property NFarbe
            Get
                ' The later comparisons convert the numeric text to a number through late binding:
                ' a negative value (supply below demand) is green, a positive one salmon and
                ' exactly zero orange.
                If NVersorgung = "?" Or NVersorgung = "-" Then Return New SolidColorBrush(Colors.LightGoldenrodYellow)
                If NVersorgung < 0 Then Return New SolidColorBrush(Colors.LightGreen)
                If NVersorgung > 0 Then Return New SolidColorBrush(Colors.LightSalmon)
                Return New SolidColorBrush(Colors.Orange)
            End Get
        End Property

        Public Property PSaldo As String
            Get
                ' Same sign flip as NSaldo but based on SaldoP, whose "?" placeholder passes
                ' through unchanged.
                Dim n = Me.SaldoP
                If IsNumeric(n) Then
                    Dim Wert As Integer = Integer.Parse(n)
                    Return $"{If(Wert > 0, "-", "+")}{Math.Abs(Wert)}"
                Else
                    Return n
                End If
            End Get
            Set(value As String)

            End Set
        End Property

        Public ReadOnly Property PFarbe
            Get
                If IsNumeric(Me.SaldoP) Then
                    ' Same colour scheme as NFarbe driven by SaldoP; both a zero balance and the
                    ' "?" placeholder fall through to orange.
                    Dim Wert As Double = Double.Parse(Me.SaldoP)
                    If Wert < 0 Then Return New SolidColorBrush(Colors.LightGreen)
                    If Wert > 0 Then Return New SolidColorBrush(Colors.LightSalmon)
                End If
                Return New SolidColorBrush(Colors.Orange)
            End Get
        End Property

        Public ReadOnly Property SaldoN
            Get
                If Me.BedarfsWert?.NBedarf IsNot Nothing Then
                    ' Same arithmetic as NVersorgung, but it returns a boxed number instead of
                    ' text and "?" when no N demand exists, which the IsNumeric checks in FarbeN
                    ' rely on.
                    Return (Me.BedarfsWert.NBedarf - Math.Round(Me.WdNver + Me.MdNwirk + Me.WeideNver, 0)) * -1
                Else
                    Return "?"
                End If
            End Get
        End Property

        Public ReadOnly Property SaldoP
            Get
                If Me.PBedarf IsNot Nothing Then
                    ' Uses the demand chosen by PBedarf. Example with the removal setting on:
                    ' PBedarf 60, AbfuhrP 75 and supply 70 give (75 - 70) * -1 = -5.
                    Return (Me.PBedarf - Math.Round(Me.WdP + Me.MdP + Me.WeideP, 0)) * -1
                Else
                    Return "?"
                End If
            End Get
        End Property

        Public ReadOnly Property SaldoK
            Get
                If Me.KBedarf IsNot Nothing Then
                    Return (Me.KBedarf - Math.Round(Me.WdK + Me.MdK + Me.WeideK, 0)) * -1
                Else
                    Return "?"
                End If
            End Get
        End Property

        Public ReadOnly Property SaldoMg
            Get
                If Me.MgBedarf IsNot Nothing Then
                    Return (Me.MgBedarf - Math.Round(Me.WdMg + Me.MdMg + Me.WeideMg, 0)) * -1
                Else
                    Return "?"
                End If
            End Get
        End Property

        Public ReadOnly Property FarbeN
            Get
                ' Returns colour names, not brushes; a zero balance counts as green here, while
                ' NFarbe shows it orange, and "?" yields Nothing.
                If IsNumeric(SaldoN) Then
                    If SaldoN > 0 Then
                        Return "LightSalmon"
                    Else
                        Return "LightGreen"
                    End If
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Public ReadOnly Property FarbeP
            Get
                ' Only an oversupply is highlighted; shortfall, zero and "?" all return Nothing.
                If IsNumeric(SaldoP) Then
                    If SaldoP > 0 Then
                        Return "LightSalmon"
                    Else
                        Return Nothing
                    End If
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Public Property VersorgungP As String
        Public Property VersorgungK As String
        Public Property VersorgungMg As String

        Public Property HatBeweidung As Boolean


#End Region

        ''' <summary>
        ''' With the removal setting on, the larger of demand and removal wins, and either one alone
        ''' is used when the other is missing. With the setting off only the demand counts. Returns
        ''' Nothing when BedarfsWert or the needed values are absent.
        ''' </summary>
        Public ReadOnly Property PBedarf As Integer?
            Get
                If AbfuhrAnstattEntzug Then
                    If Me.BedarfsWert?.PBedarf IsNot Nothing AndAlso Me.BedarfsWert?.AbfuhrP IsNot Nothing Then
                        Return If(Me.BedarfsWert.PBedarf > Me.BedarfsWert.AbfuhrP, Me.BedarfsWert.PBedarf, Me.BedarfsWert.AbfuhrP)
                    ElseIf Me.BedarfsWert?.PBedarf IsNot Nothing Then
                        Return Me.BedarfsWert.PBedarf
                    ElseIf Me.BedarfsWert?.AbfuhrP IsNot Nothing Then
                        Return Me.BedarfsWert.AbfuhrP
                    End If
                Else
                    If Me.BedarfsWert?.PBedarf IsNot Nothing Then
                        Return Me.BedarfsWert.PBedarf
                    End If
                End If
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' Same selection rule as PBedarf, applied to the K values.
        ''' </summary>
        Public ReadOnly Property KBedarf As Integer?
            Get
                If AbfuhrAnstattEntzug Then
                    If Me.BedarfsWert?.KBedarf IsNot Nothing AndAlso Me.BedarfsWert?.AbfuhrK IsNot Nothing Then
                        Return If(Me.BedarfsWert.KBedarf > Me.BedarfsWert.AbfuhrK, Me.BedarfsWert.KBedarf, Me.BedarfsWert.AbfuhrK)
                    ElseIf Me.BedarfsWert?.KBedarf IsNot Nothing Then
                        Return Me.BedarfsWert.KBedarf
                    ElseIf Me.BedarfsWert?.AbfuhrK IsNot Nothing Then
                        Return Me.BedarfsWert.AbfuhrK
                    End If
                Else
                    If Me.BedarfsWert?.KBedarf IsNot Nothing Then
                        Return Me.BedarfsWert.KBedarf
                    End If
                End If
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' Same selection rule as PBedarf, applied to the Mg values.
        ''' </summary>
        Public ReadOnly Property MgBedarf As Integer?
            Get
                If AbfuhrAnstattEntzug Then
                    If Me.BedarfsWert?.MgBedarf IsNot Nothing AndAlso Me.BedarfsWert?.AbfuhrMg IsNot Nothing Then
                        Return If(Me.BedarfsWert.MgBedarf > Me.BedarfsWert.AbfuhrMg, Me.BedarfsWert.MgBedarf, Me.BedarfsWert.AbfuhrMg)
                    ElseIf Me.BedarfsWert?.MgBedarf IsNot Nothing Then
                        Return Me.BedarfsWert.MgBedarf
                    ElseIf Me.BedarfsWert?.AbfuhrMg IsNot Nothing Then
                        Return Me.BedarfsWert.AbfuhrMg
                    End If
                Else
                    If Me.BedarfsWert?.MgBedarf IsNot Nothing Then
                        Return Me.BedarfsWert.MgBedarf
                    End If
                End If
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' True only when the setting is on, both values exist and the removal strictly exceeds the
        ''' demand; a tie reports False even though PBedarf then returns the equal removal value.
        ''' </summary>
        Public ReadOnly Property IstPAbfuhr As Boolean
            Get
                If AbfuhrAnstattEntzug AndAlso Me.BedarfsWert?.PBedarf IsNot Nothing AndAlso Me.BedarfsWert?.AbfuhrP IsNot Nothing Then
                    Return Me.BedarfsWert.AbfuhrP > Me.BedarfsWert.PBedarf
                End If
                Return False
            End Get
        End Property
        ''' <summary>
        ''' Same test as IstPAbfuhr for the K values.
        ''' </summary>
        Public ReadOnly Property IstKAbfuhr As Boolean
            Get
                If AbfuhrAnstattEntzug AndAlso Me.BedarfsWert?.KBedarf IsNot Nothing AndAlso Me.BedarfsWert?.AbfuhrK IsNot Nothing Then
                    Return Me.BedarfsWert.AbfuhrK > Me.BedarfsWert.KBedarf
                End If
                Return False
            End Get
        End Property
        ''' <summary>
        ''' Same test as IstPAbfuhr for the Mg values.
        ''' </summary>
        Public ReadOnly Property IstMgAbfuhr As Boolean
            Get
                If AbfuhrAnstattEntzug AndAlso Me.BedarfsWert?.MgBedarf IsNot Nothing AndAlso Me.BedarfsWert?.AbfuhrMg IsNot Nothing Then
                    Return Me.BedarfsWert.AbfuhrMg > Me.BedarfsWert.MgBedarf
                End If
                Return False
            End Get
        End Property


    End Class

End Namespace
