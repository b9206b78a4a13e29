' Represents one plant-protection booking detail that can point to up to five `PsIndikation`
' entries. `WZ` derives a single waiting time from the first three of them.
Namespace Buchen
  Public Class PsDetail
    Inherits BuchungsDetailElementMaster

    Public Sub New(P As DatenMaster)
      parent = P
      Bereich = BuchungsBereich.Pflanzenschutz
    End Sub

    Public Property PSGrund As Stammdaten.StammdatenMaster.StammdatenElement
    Public Property BlattDuenger As System.Nullable(Of Guid)

    Public Property Ind1 As Betriebsmittel.PsIndikation
    Public Property Ind2 As Betriebsmittel.PsIndikation
    Public Property Ind3 As Betriebsmittel.PsIndikation
    Public Property Ind4 As Betriebsmittel.PsIndikation
    Public Property Ind5 As Betriebsmittel.PsIndikation

    ''' <summary>
    ''' Ermittelt die WZ des Detailelments
    ''' </summary>
    Public Function WZ() As String
      ' Starts from `Ind1`'s waiting time as is, then takes the larger numeric value from
      ' `Ind2`/`Ind3`. For example, Ind1 "x", Ind2 "14" and Ind3 "21" give "x", then "14", then
      ' "21". The result is "" when all are empty.
      Dim result As String = ""
      If Ind1 IsNot Nothing Then result = Ind1.Wartezeit
      If Ind2 IsNot Nothing AndAlso IsNumeric(Ind2.Wartezeit) Then
        If Not IsNumeric(result) Then
          result = Ind2.Wartezeit
        Else
          If CInt(Ind2.Wartezeit) > CInt(result) Then result = Ind2.Wartezeit
        End If
      End If
      If Ind3 IsNot Nothing AndAlso IsNumeric(Ind3.Wartezeit) Then
        If Not IsNumeric(result) Then
          result = Ind3.Wartezeit
        Else
          If CInt(Ind3.Wartezeit) > CInt(result) Then result = Ind3.Wartezeit
        End If
      End If
      Return result
    End Function
  End Class
End Namespace
