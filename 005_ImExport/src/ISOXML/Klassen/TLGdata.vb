' Holds one TLG entry for a device: optional active and pause time spans, its binary data and two
' DLV lists, with ToString returning the TLG name.
Imports ImExport.ISOXML.Element

Namespace ISOXML.Klassen
Public Class TLGdata

        Public Property TLG As String
        Public Property Device As String
        Public Property AktivVon As DateTime?
        Public Property AktivBis As DateTime?
        Public Property PauseVon As DateTime?
        Public Property PauseBis As DateTime?

         Public Property BinaryData As New List(Of BinData)
         Public Property DeviceDLV As New List(Of [DLV])
         Public Property DLVTotal As New List(Of [DLV])

        Public Overrides Function ToString() As String
            Return TLG
        End Function
    End Class
End Namespace
