Imports System.IO
Imports PdfSharp.Fonts

''' <summary>
''' Resolves the reports' typeface "Calibri" from font files: the Windows font folder first, else
''' Carlito, its metric-compatible free face (Debian package fonts-crosextra-carlito). Other
''' families are left to PDFsharp's platform resolver.
''' </summary>
Friend Class CalibriFontResolver
    Implements IFontResolver

    Public Function ResolveTypeface(familyName As String, isBold As Boolean, isItalic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
        If Not String.Equals(familyName, "Calibri", StringComparison.OrdinalIgnoreCase) Then Return Nothing
        Dim stil As Integer = If(isBold, 1, 0) + If(isItalic, 2, 0)
        If Datei(stil) Is Nothing Then Return Nothing
        Return New FontResolverInfo("Calibri#" & stil)
    End Function

    Public Function GetFont(faceName As String) As Byte() Implements IFontResolver.GetFont
        Return File.ReadAllBytes(Datei(CInt(faceName.Split("#"c)(1))))
    End Function

    ''' <summary>
    ''' stil: 0 regular, 1 bold, 2 italic, 3 bold italic. Nothing when no file is found.
    ''' </summary>
    Private Shared Function Datei(stil As Integer) As String
        Dim kandidaten As String() = {
            Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Fonts), {"calibri.ttf", "calibrib.ttf", "calibrii.ttf", "calibriz.ttf"}(stil)),
            Path.Combine("/usr/share/fonts/truetype/crosextra", {"Carlito-Regular.ttf", "Carlito-Bold.ttf", "Carlito-Italic.ttf", "Carlito-BoldItalic.ttf"}(stil))}
        Return kandidaten.FirstOrDefault(Function(d) File.Exists(d))
    End Function

End Class
