Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents

''' <summary>
''' RichText Helper
''' </summary>
Public Class RichTextBoxHelper
    Inherits DependencyObject

    ''' <summary>
    ''' Attached string property carrying the document as plain text, the form in which comments
    ''' are stored and printed. It binds two-way by default, so a binding needs no Mode.
    ''' </summary>
    Public Shared ReadOnly DocumentXamlProperty As DependencyProperty =
    DependencyProperty.RegisterAttached(
        "DocumentXaml",
        GetType(String),
        GetType(RichTextBoxHelper),
        New FrameworkPropertyMetadata _
        With {
            .BindsTwoWayByDefault = True,
            .PropertyChangedCallback =
                 Sub(obj, e)
                     ' Only RichTextBox targets are supported. DirectCast throws for any other
                     ' element.
                     If _isSyncing Then Return
                     Dim RichTextBox = DirectCast(obj, RichTextBox)

                     Dim DocumentXaml As String = GetDocumentXaml(RichTextBox)
                     ' A new FlowDocument on every change replaces the shown content instead of
                     ' adding to it.
                     Dim Document As New FlowDocument()
                     Dim Range As New TextRange(Document.ContentStart, Document.ContentEnd)

                     ' The text is encoded as UTF-8 and loaded in the DataFormats.Text format.
                     If DocumentXaml IsNot Nothing Then
                         Range.Load(
                            New MemoryStream(Text.Encoding.UTF8.GetBytes(DocumentXaml)),
                            DataFormats.Text)
                     End If

                     _isSyncing = True
                     Try
                         RichTextBox.Document = Document
                     Finally
                         _isSyncing = False
                     End Try

                     RemoveHandler RichTextBox.TextChanged, AddressOf RichTextBox_TextChanged
                     AddHandler RichTextBox.TextChanged, AddressOf RichTextBox_TextChanged
                 End Sub
                 }
        )

    <ThreadStatic> Private Shared _isSyncing As Boolean

    Private Shared Sub RichTextBox_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)
        If _isSyncing Then Return
        Dim RichTextBox = DirectCast(sender, RichTextBox)
        Dim Range As New TextRange(RichTextBox.Document.ContentStart, RichTextBox.Document.ContentEnd)
        ' The range ends with the last paragraph's line break, which loading would turn into an
        ' extra empty paragraph, so it is not written back.
        Dim Inhalt As String = Range.Text
        If Inhalt.EndsWith(vbCrLf) Then Inhalt = Inhalt.Substring(0, Inhalt.Length - vbCrLf.Length)
        _isSyncing = True
        Try
            SetDocumentXaml(RichTextBox, Inhalt)
        Finally
            _isSyncing = False
        End Try
    End Sub
    Public Shared Function GetDocumentXaml(ByVal obj As DependencyObject) As String
        Return CType(obj.GetValue(DocumentXamlProperty), String)
    End Function
    Public Shared Sub SetDocumentXaml(ByVal obj As DependencyObject, ByVal value As String)
        obj.SetValue(DocumentXamlProperty, value)
    End Sub
End Class ' RichTextBoxHelper
