Imports ImExport.ISOXML.Element

Namespace ISOXML.Klassen
''' <summary>
''' Holds everything collected for the selected job. The lists start empty, so callers can add to
''' them without a null check.
''' </summary>
Public Class GesamtTaskData
    ''' <summary>
    ''' Alle Devices im ausgewählten Auftrag
    ''' </summary>
    ''' <returns></returns>
    Public Property Devices As List(Of [DVC]) = New List(Of [DVC])
    ''' <summary>
    ''' Alle Tasks im ausgewählten Auftrag
    ''' </summary>
    ''' <returns></returns>
    Public Property Tasks As List(Of TSKdata) = New List(Of TSKdata)
    ''' <summary>
    ''' Informationen zu allen Feldern
    ''' </summary>
    ''' <returns></returns>
    Public Property Felder As New List(Of Feld)
    ''' <summary>
    ''' Alle Hofeinträge
    ''' </summary>
    ''' <returns></returns>
    Public Property Landwirte As New List(Of NameDaten)
    Public Property Kunden As New List(Of NameDaten)
    Public Property Arbeiter As New List(Of NameDaten)
    ''' <summary>
    ''' The current selection is held as plain strings, and each is Nothing until something is
    ''' selected.
    ''' </summary>
    Public Property AktuellesDevice As String
    Public Property AktuellerTask As String
    Public Property AkutelleTLG As String
    Public Property TabIndex As Integer
End Class
End Namespace
