' Keeps three linked forms of one duration in step: a clock string in hours and minutes, decimal
' hours, and the reciprocal of the decimal hours. Each public setter stores its raw input and
' calls ZeitRechner with the matching mode. ZeitRechner turns that input into decimal hours and
' then rewrites all backing fields from that one value. It then raises ZeitVerändert and
' PropertyChanged for the other two calculated properties and HaZeitStr. HaZeitStr is only stored
' here; the calculation only clears it.
Imports System.ComponentModel

Namespace MaschinenVerwaltung
    Public Class ZeitUmrechner
        Implements INotifyPropertyChanged

#Region "Events"

        Public Event ZeitVerändert()

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Private Sub OnPropertyChanged(value As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(value))
        End Sub
#End Region

#Region "Eigenschaften"
        Private _ZeitStr As String

        Public Property ZeitStr As String
            Get
                Return _ZeitStr
            End Get
            Set(value As String)
                _ZeitStr = value
                ZeitRechner(RechenModi.AusZeit)
            End Set
        End Property

        Private _DezimalZeit As Double?
        ''' <summary>
        ''' Exposed as a String so an unset value can be shown as an empty text; the getter converts
        ''' the stored Double implicitly.
        ''' </summary>
        Public Property DezimalZeit As String
            Get
                If _DezimalZeit.HasValue Then
                    Return _DezimalZeit.Value
                Else
                    Return ""
                End If
            End Get
            Set(value As String)
                ' Non-numeric input clears the value, which ZeitRechner treats as zero and
                ' therefore clears every field.
                If IsNumeric(value) Then
                    _DezimalZeit = CDbl(value)
                Else
                    _DezimalZeit = Nothing
                End If
                ZeitRechner(RechenModi.DecimalZeit)
            End Set
        End Property

        Private _HaZeit As Double?
        Public Property HaZeit As String
            Get
                If _HaZeit.HasValue Then
                    Return _HaZeit.Value
                Else
                    Return ""
                End If
            End Get
            Set(value As String)
                If IsNumeric(value) Then
                    _HaZeit = CDbl(value)
                Else
                    _HaZeit = Nothing
                End If
                ZeitRechner(RechenModi.HaZeit)
            End Set
        End Property

        Private _HaZeitStr As String

        Public Property HaZeitStr As String
            Get
                Return _HaZeitStr
            End Get
            Set(value As String)
                _HaZeitStr = value
            End Set
        End Property
#End Region


#Region "Methoden"

        Private Sub ZeitRechner(Modus As RechenModi)
            Dim DezZeit As Double

            Select Case Modus
                Case RechenModi.DecimalZeit
                    If _DezimalZeit.HasValue Then
                        DezZeit = _DezimalZeit.Value
                    Else
                        DezZeit = 0
                    End If

                Case RechenModi.HaZeit
                    ' Reciprocal input, e.g. HaZeit 4 gives DezZeit 0.25; zero, negative or empty
                    ' input leads to the zero branch.
                    If _HaZeit.HasValue AndAlso _HaZeit > 0 Then
                        DezZeit = 1 / _HaZeit
                    Else
                        DezZeit = 0
                    End If

                Case RechenModi.AusZeit
                    If Not String.IsNullOrWhiteSpace(_ZeitStr) Then
                        ' ":", "." and "," all act as the separator, e.g. "1:30" becomes "1,30",
                        ' splits into "1" and "30", and gives 1 + 30/60 = 1.5. Only the first two
                        ' characters of the minute part count, so "1:305" also gives 1.5.
                        Dim rVal As String = _ZeitStr.Replace(":", ",")
                        rVal = rVal.Replace(".", ",")
                        Dim tl As String() = rVal.Split(",")
                        If IsNumeric(tl(0)) Then DezZeit = CDbl(tl(0))
                        If tl.Length > 1 Then
                            If IsNumeric(tl(1)) Then
                                DezZeit += (CInt(Left$(tl(1), 2)) / 60)
                            End If
                        End If
                    Else
                        DezZeit = 0
                    End If
            End Select
            ' A result of exactly zero, whether from empty, invalid or zero input, clears all four
            ' fields, including the text just entered.
            If DezZeit = 0 Then
                _HaZeitStr = ""
                _ZeitStr = ""
                _DezimalZeit = Nothing
                _HaZeit = Nothing
            Else
                ' Example: DezZeit 1.5 gives DezimalZeit 1.5, HaZeit 0.67 (1/1.5 rounded), h =
                ' 1500 \ 1000 = 1, M = 0.5 and ZeitStr "1:30". Minutes are not padded, so 1.05
                ' gives "1:3".
                _DezimalZeit = Math.Round(DezZeit, 2)
                _HaZeit = Math.Round(1 / DezZeit, 2)
                Dim h As Long = (DezZeit * 1000) \ 1000
                Dim M As Double = DezZeit Mod 1
                _ZeitStr = h & ":" & Math.Round(M * 60, 2)
            End If

            RaiseEvent ZeitVerändert()
            ' The property whose setter started the call is not announced, even though its backing
            ' field may have been rewritten or cleared.
            Select Case Modus
                Case RechenModi.DecimalZeit
                    OnPropertyChanged("HaZeitStr")
                    OnPropertyChanged("ZeitStr")
                    OnPropertyChanged("HaZeit")

                Case RechenModi.HaZeit
                    OnPropertyChanged("HaZeitStr")
                    OnPropertyChanged("ZeitStr")
                    OnPropertyChanged("DezimalZeit")

                Case RechenModi.AusZeit
                    OnPropertyChanged("HaZeitStr")
                    OnPropertyChanged("HaZeit")
                    OnPropertyChanged("DezimalZeit")

            End Select
        End Sub

#End Region

#Region "Subklassen"

        ''' <summary>
        ''' Tells ZeitRechner which backing field holds the new input.
        ''' </summary>
        Public Enum RechenModi
            AusZeit = 0
            DecimalZeit = 1
            HaZeit = 2
        End Enum


#End Region
    End Class
End Namespace
