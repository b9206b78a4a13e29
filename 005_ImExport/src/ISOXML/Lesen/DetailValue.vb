' Wraps one raw process-data integer identified by a DDI string and resolves, from the device
' description passed in, the matching data-point definition (DPD) and, through its object id, the
' value presentation (DVP). Value, Einheit and DataName read those two definitions and fall back
' to the raw number or "?" when they are missing. DetailArt sorts the DDI into a fixed set of
' quantity kinds.
Imports ImExport.ISOXML.Element
Imports ImExport.ISOXML.Lesen.TLGinfo
Imports ImExport.ISOXML.NodeTrees

Namespace ISOXML.Lesen
    Public Class DetailValue

        ''' <summary>
        ''' Takes the first DPD whose DDI string equals ddi exactly, so "0074" and "74" do not
        ''' match; the DVP is looked up only when the DPD carries an object id above zero, otherwise
        ''' DVP stays Nothing.
        ''' </summary>
        Sub New(ddi As String, dvc As DVCinfo)
            Me.DDI = ddi
            Me.DVCinfo = dvc
            Me.DPD = (From dp In dvc.DPDs Where dp.DDI = ddi).FirstOrDefault
            If Me.DPD IsNot Nothing Then
                If Me.DPD.DVPobjektId > 0 Then
                    Me.DVP = dvc.DVPs.Item(Me.DPD.DVPobjektId)
                End If
            End If
        End Sub

        Public Property DVCinfo As DVCinfo

        ''' <summary>The quantity a process value measures, from its DDI (DetailArt).</summary>
        Public Enum DetailTyp
            Unbekannt
            Fläche
            Liter
            Gewicht
            Feuchte
            Ertrag
            Diesel
            DieselIneffektiv
            Anzahl
            Strecke
            Dauer
        End Enum

        Public ReadOnly Property DetailArt As DetailTyp
            Get
                ' A DDI not listed falls out of the Select without a Return, so the getter yields
                ' the enum default, Unbekannt; "0094" and "013C" both count as Diesel.
                Select Case DDI
                    Case "0074"
                        Return DetailTyp.Fläche
                    Case "0050"
                        Return DetailTyp.Liter
                    Case "0051"
                        Return DetailTyp.Gewicht
                    Case "0106"
                        Return DetailTyp.Feuchte
                    Case "005A"
                        Return DetailTyp.Ertrag
                    Case "0094", "013C"
                        Return DetailTyp.Diesel
                    Case "013D"
                        Return DetailTyp.DieselIneffektiv
                    Case "0052"
                        Return DetailTyp.Anzahl
                    Case "0075"
                        Return DetailTyp.Strecke
                    Case "0077"
                        Return DetailTyp.Dauer
                End Select
            End Get
        End Property

        Public ReadOnly Property Value As Double
            Get
                If DVP IsNot Nothing Then
                    ' The offset is added before scaling, then rounded to Digits places with
                    ' Math.Round's default to-even rounding, e.g. raw 1500, offset 0, scale 0.001,
                    ' digits 2 gives 1.5.
                    Return Math.Round((RAWvalue + DVP.Offset) * DVP.Scale, DVP.Digits)
                Else
                    Return RAWvalue
                End If
            End Get
        End Property

        Public ReadOnly Property Einheit As String
            Get
                If DVP IsNot Nothing Then
                    If DVP.UnitName IsNot Nothing Then
                        Return DVP.UnitName
                    End If
                End If
                Return "?"
            End Get
        End Property

        Public ReadOnly Property DataName As String
            Get
                If DPD IsNot Nothing Then
                    Return DPD.Name
                Else
                    Return "?"
                End If
            End Get
        End Property

        ''' <summary>
        ''' Set by the caller after construction; Value is computed from it on each read, not
        ''' cached.
        ''' </summary>
        Public Property RAWvalue As Integer

        Public Property DDI As String

        Public Property DPD As DPD

        Public Property DVP As DVP

        ''' <summary>
        ''' Holds a time span from Beginn to Ende together with the partial tracks that fall in it.
        ''' </summary>
        Public Class UnbekdannteSequenz

            Public Property Beginn As DateTime

            Public Property Ende As DateTime

            Public Property TeilFahrspur As New List(Of TeilSpur)

        End Class

    End Class

End Namespace
