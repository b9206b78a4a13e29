Imports System.ComponentModel
Imports Datenmodel.Lagerung

Namespace LagerVerwaltung
    ''' <summary>
    ''' Edits one cell of a storage site (ucLagerZelle); every check reports to the site's
    ''' DetailCheck.
    ''' </summary>
    Public Class VmZelleEdit
        Inherits ViewModellMaster
        Implements IDataErrorInfo

        ''' <summary>
        ''' Zelle and Parent must be set before binding, because the checks and OnDelete use them.
        ''' </summary>
        Public Property Zelle As LagerZellen.LagerZelle
        Public Property Parent As VmLagerEdit

        ''' <summary>
        ''' Both flags stay False until their column has been checked, so DatenOK is False before
        ''' then.
        ''' </summary>
        Private bName, bKapazitaet As Boolean

        Public Function ItemCheck(columnName As String) As String
            Dim Ergebnis As String = ""
            Select Case columnName
                Case "Name"
                    ' Name needs at least 1 character. Capacity must be non-empty and greater than
                    ' zero, and a value that cannot be converted counts as invalid.
                    bName = Prüfen.WertCheck(Zelle.Name, Ergebnis, 1)
                Case "Kapazitaet"
                    bKapazitaet = Prüfen.WertCheck(Zelle.Kapazitaet, Ergebnis, 0, True)
            End Select
            OnPropertyChanged(NameOf(DatenOK))
            ' Every column check re-runs the site's DetailCheck so that the site's overall state
            ' follows each cell.
            Parent?.DetailCheck()
            Return Ergebnis
        End Function

        Default Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
            Get
                Return ItemCheck(columnName)
            End Get
        End Property

        Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
            Get
                Return ""
            End Get
        End Property

        Public ReadOnly Property DatenOK As Boolean
            Get
                Return bName AndAlso bKapazitaet
            End Get
        End Property

        ''' <summary>
        ''' Removes the cell: a new cell leaves the site, a stored one is hidden and marked deleted.
        ''' </summary>
        Public Sub OnDelete()
            If Not Prüfen.Rückfrage(Zelle) Then Exit Sub
            ' A cell with no id or still marked Insert is removed from both the model list and the
            ' view list. A stored cell stays, flagged deleted and hidden, and the filter and site
            ' check then refresh.
            If Zelle.Id Is Nothing OrElse Zelle.Insert Then
                Parent.Daten.Zellen.Remove(Zelle)
                Parent.ZellenListe.Remove(Me)
            Else
                Zelle.geloescht = True
                Zelle.Anzeigen = False
            End If
            Parent.ZellenFiltern()
            Parent.DetailCheck()
        End Sub
    End Class
End Namespace
