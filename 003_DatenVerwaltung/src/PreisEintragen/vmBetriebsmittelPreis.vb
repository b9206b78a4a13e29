Imports Datenmodel

Namespace PreisEintragen
    ''' <summary>
    ''' One operating supply whose price is entered afterwards, with the bookings that use it.
    ''' </summary>
    Public Class vmBetriebsmittelPreis
        Inherits ViewModellMaster

        Public Property Mittel As Datenmodel.Betriebsmittel.BetriebsmittelElementMaster

        Private _Preis As Double?
        Public Property Preis As Double?
            Get
                Return _Preis
            End Get
            Set(value As Double?)
                _Preis = value
                OnPropertyChanged("Preis")
            End Set
        End Property

        Private _Buchungen As List(Of Buchen.Sammelbuchung)
        ''' <summary>Replacing the list re-evaluates the prices; Mittel must be set first.</summary>
        Public Property Buchungen As List(Of Buchen.Sammelbuchung)
            Get
                Return _Buchungen
            End Get
            Set(value As List(Of Buchen.Sammelbuchung))
                _Buchungen = value
                PreiseBewerten()
            End Set
        End Property

        ''' <summary>
        ''' Summarises the prices that the bookings' details of this supply carry: one price, none,
        ''' or a range (with "Ohne | " when some details have no price).
        ''' </summary>
        Sub PreiseBewerten()
            Dim Preise As New List(Of Double?)
            For Each sb In Buchungen
                For Each Dtl In sb.Details
                    If Dtl.Mittel Is Mittel AndAlso Not Preise.Contains(Dtl.Preis) Then Preise.Add(Dtl.Preis)
                Next
            Next
            Dim EH = Mittel.PreisEH?.Name
            If Preise.Count = 1 AndAlso Preise(0).HasValue Then
                PreisHinweis = "Preis einheitlich"
                PreisSpanne = String.Format("{0:0.00} €/{1}", Preise(0), EH)
                PreisStatus = 1
            ElseIf Preise.Count <= 1 Then
                PreisHinweis = "kein Preis erfasst"
                PreisSpanne = ""
                PreisStatus = 0
            Else
                Dim Werte = Preise.Where(Function(p) p.HasValue).Select(Function(p) p.Value).ToList
                PreisSpanne = If(Preise.Any(Function(p) Not p.HasValue), "Ohne | ", "")
                If Werte.Count > 0 Then PreisSpanne &= String.Format("{0:0.00} bis {1:0.00} €/{2}", Werte.Min, Werte.Max, EH)
                PreisHinweis = "verschiedene Preise"
                PreisStatus = 2
            End If
            OnPropertyChanged("PreisSpanne")
            OnPropertyChanged("PreisHinweis")
            OnPropertyChanged("PreisStatus")
        End Sub

        Public Property PreisHinweis As String
        Public Property PreisSpanne As String
        Public Property PreisStatus As Integer
    End Class
End Namespace
