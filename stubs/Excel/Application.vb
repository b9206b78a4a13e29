' Stand-in for Excel's automation object model as the program drives it late-bound after
' CreateObject("Excel.Application"): Application, Workbooks, Workbook, Worksheet and Range with
' only the members the program calls. ClosedXML opens, writes and saves the workbooks. Excel shows
' a workbook when it is made visible; here the workbook is then saved as a result file in
' Ausgabeordner (and opened with the system's program for it on Windows).
Imports System.IO
Imports System.Runtime.InteropServices
Imports ClosedXML.Excel

<ProgId("Excel.Application")>
Public Class Application
    ''' <summary>Folder of the result files; by default "ProFlura Excel" in the temp folder.</summary>
    Public Shared Property Ausgabeordner As String = Path.Combine(Path.GetTempPath(), "ProFlura Excel")

    Public ReadOnly Property Workbooks As New Workbooks()

    Private _Visible As Boolean
    Public Property Visible As Boolean
        Get
            Return _Visible
        End Get
        Set(value As Boolean)
            _Visible = value
            If value Then
                For Each wb In Workbooks.Liste
                    wb.Zeigen()
                Next
            End If
        End Set
    End Property

    Public Property DisplayAlerts As Boolean = True

    Public Sub Quit()
        For Each wb In Workbooks.Liste.ToList
            wb.Close(False)
        Next
    End Sub
End Class

Public Class Workbooks
    Friend ReadOnly Liste As New List(Of Workbook)

    ''' <summary>Opens a workbook file; a missing file throws like Excel's Open.</summary>
    Public Function Open(Filename As String, Optional UpdateLinks As Object = Nothing, Optional [ReadOnly] As Object = Nothing) As Workbook
        If Not File.Exists(Filename) Then Throw New FileNotFoundException($"'{Filename}' wurde nicht gefunden.", Filename)
        ' Read from memory: ClosedXML keeps the source for saving, and the file stays free.
        Dim xl As New XLWorkbook(New MemoryStream(File.ReadAllBytes(Filename)))
        Dim wb As New Workbook(Me, xl, Path.GetFileNameWithoutExtension(Filename), If([ReadOnly] Is Nothing, Filename, If(CBool([ReadOnly]), Nothing, Filename)))
        Liste.Add(wb)
        Return wb
    End Function

    Public Function Add(Optional Template As Object = Nothing) As Workbook
        Dim xl As New XLWorkbook()
        xl.AddWorksheet("Tabelle1")
        Dim wb As New Workbook(Me, xl, "Mappe" & (Liste.Count + 1), Nothing)
        Liste.Add(wb)
        Return wb
    End Function

    Public ReadOnly Property Count As Integer
        Get
            Return Liste.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(Index As Object) As Workbook
        Get
            If TypeOf Index Is String Then Return Liste.First(Function(w) String.Equals(w.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
            Return Liste(CInt(Index) - 1)
        End Get
    End Property
End Class

Public Class Workbook
    Private ReadOnly Eltern As Workbooks
    Friend ReadOnly XL As XLWorkbook
    Public ReadOnly Property Name As String
    ''' <summary>The file the workbook was opened from (Nothing when read-only or new) or last saved to.</summary>
    Public Property FullName As String

    Friend Sub New(eltern As Workbooks, xl As XLWorkbook, name As String, datei As String)
        Me.Eltern = eltern : Me.XL = xl : Me.Name = name : FullName = datei
    End Sub

    ''' <summary>A sheet by its name or its number (from 1).</summary>
    Public ReadOnly Property Sheets(Index As Object) As Worksheet
        Get
            Dim ws As IXLWorksheet = Nothing
            If TypeOf Index Is String Then
                If Not XL.TryGetWorksheet(CStr(Index), ws) Then Throw New COMException($"Blatt '{Index}' gibt es in {Name} nicht.")
            Else
                ws = XL.Worksheet(CInt(Index))
            End If
            Return New Worksheet(ws)
        End Get
    End Property

    Public ReadOnly Property Worksheets(Index As Object) As Worksheet
        Get
            Return Sheets(Index)
        End Get
    End Property

    Public Sub SaveAs(Filename As String)
        XL.SaveAs(Filename)
        FullName = Filename
    End Sub

    Public Sub Save()
        If FullName Is Nothing Then Throw New COMException($"{Name} ist schreibgeschützt geöffnet.")
        XL.SaveAs(FullName)
    End Sub

    Public Sub Close(Optional SaveChanges As Object = Nothing)
        If SaveChanges IsNot Nothing AndAlso CBool(SaveChanges) Then Save()
        Eltern.Liste.Remove(Me)
        XL.Dispose()
    End Sub

    ''' <summary>What Excel's window shows: the workbook saved as a new result file.</summary>
    Friend Sub Zeigen()
        Directory.CreateDirectory(Application.Ausgabeordner)
        Dim datei = Path.Combine(Application.Ausgabeordner, $"{Name} {Now:yyyyMMdd-HHmmss-fff}.xlsx")
        SaveAs(datei)
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then Process.Start(New ProcessStartInfo(datei) With {.UseShellExecute = True})
    End Sub
End Class
