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
    ''' Attached string property carrying a FlowDocument as XAML text. It binds two-way by default,
    ''' so a binding needs no Mode.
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
                     Dim RichTextBox = DirectCast(obj, RichTextBox)

                     ' DocumentXamlが有効なXaml形式FlowDocumentのXaml文字列なら、RichTextBoxにセット
                     Dim DocumentXaml As String = GetDocumentXaml(RichTextBox)
                     ' A new FlowDocument on every change replaces the shown content instead of
                     ' adding to it.
                     Dim Document As New FlowDocument()
                     Dim Range As New TextRange(Document.ContentStart, Document.ContentEnd)

                     ' The text is encoded as UTF-8 and parsed in the DataFormats.Xaml format.
                     Range.Load(
                            New MemoryStream(Text.Encoding.UTF8.GetBytes(DocumentXaml)),
                            DataFormats.Xaml)

                     RichTextBox.Document = Document
                 End Sub
                 }
        )
    Public Shared Function GetDocumentXaml(ByVal obj As DependencyObject) As String
        Return CType(obj.GetValue(DocumentXamlProperty), String)
    End Function
    Public Shared Sub SetDocumentXaml(ByVal obj As DependencyObject, ByVal value As String)
        obj.SetValue(DocumentXamlProperty, value)
    End Sub
End Class ' RichTextBoxHelper
