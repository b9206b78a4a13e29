' Three lab-specific readers of soil-sample exports override HeaderAnalyse from BodenprobenMaster
' to turn a row of column headings into the column indexes that the base class stores in its
' Spalte properties. Each reader walks the header array once and keeps a running index i. When a
' heading is recognized, the matching property is set to i. Unrecognized headings leave the
' properties unchanged but still advance i, so the indexes stay aligned with the columns of the
' data rows. If a heading occurs twice, the later column wins. Mindestanforderung is a named flag
' whose Erfuellt setter notifies bound views.
Namespace Bodenproben
Public Class LaborScheich
    Inherits BodenprobenMaster
    '''' <summary>
    '''' Ermittelt anhand der Informationen in einer Liste, welche Spalte welche Information enthält.
    '''' </summary>
    '''' <param name="Headers"></param>
    Public Overrides Sub HeaderAnalyse(Headers As String())
        Dim i As Integer = 0
        For Each head In Headers
            ' Matching is exact and case-sensitive with no trimming, so a heading with stray
            ' spaces is ignored here, unlike in LaborUniversal.
            Select Case head
                Case "Labornr."
                    Me.SpalteNummer = i
                Case "Bezeichnung"
                    Me.SpalteName = i
                Case "Nutzung"
                    Me.SpalteNutztyp = i
                Case "Bodenart"
                    Me.SpalteBodenart = i
                Case "P2O5"
                    Me.SpalteP2O5Gehalt = i
                Case "P-Klasse"
                    Me.SpaltePKlasse = i
                Case "K2O"
                    Me.SpalteK2OGehalt = i
                Case "K-Klasse"
                    Me.SpalteKKlasse = i
                Case "Mg"
                    Me.SpalteMgGehalt = i
                Case "Mg-Klasse"
                    Me.SpalteMgKlasse = i
                Case "pH"
                    Me.SpaltepHWert = i
                Case "pH-Klasse"
                    ' This lab's pH class column is stored as SpalteCaKlasse, so it is read as the
                    ' lime class.
                    Me.SpalteCaKlasse = i
                Case "dt CaO/ha"
                    Me.SpalteKalkbedarf = i
                Case Else
            End Select
            ' The increment sits outside the Select so that skipped headings still count; for
            ' headers {"Datum", "pH"}, SpaltepHWert becomes 1.
            i += 1
        Next

    End Sub
End Class
Public Class LaborUniversal
    Inherits BodenprobenMaster
    '''' <summary>
    '''' Ermittelt anhand der Informationen in einer Liste, welche Spalte welche Information enthält.
    '''' </summary>
    '''' <param name="Headers"></param>
    Public Overrides Sub HeaderAnalyse(Headers As String())
        Dim i As Integer = 0
        For Each head In Headers
            ' Trimming lets padded headings match, and several Case labels accept different lab
            ' spellings for the same column, so "Schlagnr" and "Tüten-Nr" both set SpalteNummer.
            Select Case head.Trim
                Case "Schlagnr", "Tüten-Nr"
                    Me.SpalteNummer = i
                Case "Schlagbezeichnung", "Schlag"
                    Me.SpalteName = i
                Case "Pndatum", "Probeneingang"
                    Me.SpalteDatum = i
                Case "Nutzung"
                    Me.SpalteNutztyp = i
                Case "Bodenart"
                    Me.SpalteBodenart = i
                Case "pH", "pH-Wert in CaCl2"
                    Me.SpaltepHWert = i
                Case "pHStufe"
                    Me.SpalteCaKlasse = i
                ' Plain "P" and "K" go to the element-content columns, while the oxide headings
                ' P2O5 and K2O have their own columns.
                Case "P"
                    Me.SpaltePGehalt = i
                Case "P2O5", "Phosphor (P2O5) in CAL (mg/100g)"
                    Me.SpalteP2O5Gehalt = i
                Case "PStufe"
                    Me.SpaltePKlasse = i
                Case "K"
                    Me.SpalteKGehalt = i
                Case "K2O", "Kalium (K2O) in CAL (mg/100g)"
                    Me.SpalteK2OGehalt = i
                Case "KStufe"
                    Me.SpalteKKlasse = i
                Case "Mg", "Magnesium (Mg) in CaCl2 (mg/100g)"
                    Me.SpalteMgGehalt = i
                Case "MgStufe"
                    Me.SpalteMgKlasse = i

                Case Else
            End Select
            i += 1
        Next

    End Sub

    ''' <summary>
    ''' Collects the leading digits of Text up to the first non-digit and converts them to an
    ''' integer, so "12a-3" gives 12. An empty Text or one starting with a non-digit yields 0. A
    ''' digit run too large for Integer makes CInt throw.
    ''' </summary>
    Public Function ProbenNr(Text As String) As Integer
        Dim Ziffern As String = ""
        Dim Nummer As Integer
        For i = 0 To Text.Length - 1

            If IsNumeric(Text.Substring(i, 1)) Then
                Ziffern += Text.Substring(i, 1)
            Else
                Exit For
            End If
        Next

        ' With no digits collected, Nummer keeps its default of 0.
        If IsNumeric(Ziffern) Then
            Nummer = CInt(Ziffern)
        End If

        Return Nummer
    End Function

End Class
Public Class LLHessen
    Inherits BodenprobenMaster

    ''' <summary>
    ''' Uses an exact-match ElseIf chain; "BOD-STD_Bodenart" fills SpalteBodenKlasse rather than
    ''' SpalteBodenart.
    ''' </summary>
    Public Overrides Sub HeaderAnalyse(Headers() As String)
        Dim i As Integer = 0
        For Each _var In Headers
            If _var = "BOD-STD_PrbBez" Then
                Me.SpalteNummer = i
            ElseIf _var = "BOD-STD_Schlag" Then
                Me.SpalteName = i
            ElseIf _var = "BOD-STD_Nutzart" Then
                Me.SpalteNutztyp = i
            ElseIf _var = "BOD-STD_Bodenart" Then
                Me.SpalteBodenKlasse = i
            ElseIf _var = "pH-Wert" Then
                Me.SpaltepHWert = i
            ElseIf _var = "pH-GK" Then
                Me.SpalteCaKlasse = i
            ElseIf _var = "P2O5" Then
                Me.SpalteP2O5Gehalt = i
            ElseIf _var = "P-GK" Then
                Me.SpaltePKlasse = i
            ElseIf _var = "K2O" Then
                Me.SpalteK2OGehalt = i
            ElseIf _var = "K-GK" Then
                Me.SpalteKKlasse = i
            ElseIf _var = "Mg" Then
                Me.SpalteMgGehalt = i
            ElseIf _var = "Mg-GK" Then
                Me.SpalteMgKlasse = i
            End If
            i += 1
        Next
    End Sub
End Class
Public Class Mindestanforderung
    Inherits ViewModelMaster
    ''' <summary>
    ''' Declared without a type, so Name is an Object.
    ''' </summary>
    Public Property Name
    Public Sub New(name As String)
        Me.Name = name
    End Sub
    Private _Erfuellt As Boolean
    ''' <summary>
    ''' The setter raises the change notification on every assignment, even when the value is
    ''' unchanged.
    ''' </summary>
    Public Property Erfuellt As Boolean
        Get
            Return _Erfuellt
        End Get
        Set(value As Boolean)
            _Erfuellt = value
            OnPropertyChanged("Erfuellt")
        End Set
    End Property

End Class
End Namespace
