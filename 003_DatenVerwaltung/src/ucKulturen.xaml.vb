' Code-behind for the crop list control, whose data context is a KulturenVW. Command handlers and
' buttons pass each action to the view model. Edit passes the crop id from the command parameter,
' while New passes Nothing, so both go through OnKulturEdit.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports DatenVerwaltung.Kultur

''' <summary>
''' Interaktionslogik für ucKulturen.xaml
''' </summary>
Public Class ucKulturen
    Public Sub New()
        InitializeComponent()
    End Sub
    Private Sub OnKulturEdit(sender As Object, args As ExecutedRoutedEventArgs)
        Dim VwKO = TryCast(Me.DataContext, KulturenVW)
        ' The command parameter must be a Guid or Nothing, or CType throws.
        VwKO.OnKulturEdit(CType(args.Parameter, Guid?))
    End Sub
    ''' <summary>
    ''' The delete command ignores its parameter and acts on AktuelleKultur. It does nothing when no
    ''' crop is current.
    ''' </summary>
    Private Sub OnKulturDelete(sender As Object, args As ExecutedRoutedEventArgs)
        Dim VwKO = TryCast(Me.DataContext, KulturenVW)
        ' Hiding a crop (its check box) sets geloescht and saves it.
        If VwKO.AktuelleKultur IsNot Nothing Then VwKO.AktuelleKultur.Anzeigen = False
    End Sub


    Private Sub btNew_Click(sender As Object, e As RoutedEventArgs) Handles btNew.Click
        Dim VwKO = TryCast(Me.DataContext, KulturenVW)
        ' Nothing tells OnKulturEdit to create a crop instead of editing one.
        VwKO.OnKulturEdit(Nothing)
    End Sub

    Private Sub btBWcode_Click(sender As Object, e As RoutedEventArgs) Handles btBWcode.Click
        Dim VwKO = TryCast(Me.DataContext, KulturenVW)
        VwKO.ONBWcode()
    End Sub

    Private Sub cmuAlleAbwählen_Click(sender As Object, e As RoutedEventArgs) Handles cmuAlleAbwählen.Click
        Dim VwKO = TryCast(Me.DataContext, KulturenVW)
        VwKO.OnAlleAbwählen()
    End Sub

End Class
