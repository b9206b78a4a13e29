''' <summary>
''' Short header of the booking dialog for Nmin values and other costs: date and area only.
''' </summary>
Public Class ucBasisKurz

End Class
