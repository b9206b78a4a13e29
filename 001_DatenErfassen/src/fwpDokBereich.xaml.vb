' Dialog that stores the chosen event type in Befehl, hands it to the bound VmAutoDoku for booking
' and closes with True; the close button closes it with False.
Imports System.Windows.Input

''' <summary>
''' Interaction logic for fwpDokBereich.xaml
''' </summary>
Public Class fwpDokBereich


    Public Sub OnMultiWahl(sender As Object, arg As ExecutedRoutedEventArgs)
        Dim vm As VmAutoDoku = TryCast(Me.DataContext, VmAutoDoku)
        Befehl = arg.Parameter
        If vm IsNot Nothing Then vm.OnBuchen(arg.Parameter)
        Me.DialogResult = True
    End Sub

    Public Befehl As SchlagEventTyp
    Private Sub btClose_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btClose.Click
        Me.DialogResult = False
    End Sub
End Class
