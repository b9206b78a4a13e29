''' <summary>
''' Interaction logic for ucTagesspuren.xaml
''' </summary>
Public Class ucTagesspuren


End Class
