' Defines two table-backed collections: one for plant protection active substances and one for how
' much of each substance a plant protection product contains. Each constructor registers with
' DatenMaster the dictionary's property name, the element type, its UUIDArt and a Tabelle column
' schema. Content records refer to both a product and a substance by UUID. When a content element
' is created from a DataRow, it is also linked into the referenced product's own WirkstoffListe.
Imports System.Data.Common
Imports System.Windows.Documents.DocumentStructures
Imports Datenmodel.Datenbank
Imports Datenmodel.Helper_Functions
Imports Datenmodel.Stuff.KeyFunktionen

Namespace GrundDaten
Public Class PSWirkstoffe
    Inherits DatenMaster

    Public Property WirkstoffListe As New ObservableDictionary(Of Guid, PSwirkstoff)

    Public Sub New(Datenmodel As Daten)
        MyBase.New(Datenmodel)
        Variablenname = NameOf(WirkstoffListe)
        MyType = GetType(PSwirkstoff)
        _datenArt = UUIDArt.PSWirkstoff

        ' Column keys come from NameOf, so renaming a property also renames its column key. The Id
        ' column carries the same UUIDArt as _datenArt.
        Tabelle = New Tabelle(Me, "PSWirkstoffe", "", New Dictionary(Of String, Spalte) From {
            {"Id", New Spalte("", DatenArt.UUID, UUIDArt.PSWirkstoff)},
            {NameOf(PSwirkstoff.geloescht), New Spalte("", DatenArt.BOOL)},
            {NameOf(PSwirkstoff.Genemigt), New Spalte("", DatenArt.BOOL)},
            {NameOf(PSwirkstoff.Name), New Spalte("", DatenArt.VARCHAR(100))}
                                                     })
    End Sub

    Public Class PSwirkstoff
        Inherits DatenElemetMaster

        Public Sub New(P As DatenMaster)
            parent = P
        End Sub

        Public Property Name As String
        Public Property Genemigt As Boolean
    End Class

End Class


Public Class PSWirkstoffGehalte
    Inherits DatenMaster

    Public Property GehaltsListe As New ObservableDictionary(Of Guid, PSWirkstoffGehalt)

    Public Sub New(Datenmodel As Daten)
        MyBase.New(Datenmodel)
        Variablenname = NameOf(GehaltsListe)
        MyType = GetType(PSWirkstoffGehalt)
        _datenArt = UUIDArt.PSWirkstoffGehalt

        Tabelle = New Tabelle(Me, "PSWirkstoffGehalte", "", New Dictionary(Of String, Spalte) From {
            {"Id", New Spalte("", DatenArt.UUID, UUIDArt.PSWirkstoffGehalt)},
            {NameOf(PSWirkstoffGehalt.geloescht), New Spalte("", DatenArt.BOOL)},
            {NameOf(PSWirkstoffGehalt.Menge), New Spalte("", DatenArt.DOUBLE_)},
            {NameOf(PSWirkstoffGehalt.Einheit), New Spalte("", DatenArt.VARCHAR(5))},
            {NameOf(PSWirkstoffGehalt.PSMittel), New Spalte("", DatenArt.UUID, UUIDArt.Pflanzenschutzmittel, "Id")},
            {NameOf(PSWirkstoffGehalt.Wirkstoff), New Spalte("", DatenArt.UUID, UUIDArt.PSWirkstoff, "Id")}
                                                     })
    End Sub


    ''' <summary>
    ''' Receives the freshly built element and its source row. It returns the same object after
    ''' attaching it to its product; elements without PSMittel pass through unchanged.
    ''' </summary>
    Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object

        With CType(o, PSWirkstoffGehalt)
            If Not .PSMittel Is Nothing Then
                Try
                    ' Looks for an entry with the same id in the product's list so that loading
                    ' the row again replaces that entry instead of duplicating it. Any exception
                    ' from this lookup or from the removal is swallowed.
                    Dim pre = TryCast(Me.Datenmodel.Betriebsmittel.Pflanzenschutzmittel(.PSMittel?.Id), Betriebsmittel.PsMittel)?.WirkstoffListe.FirstOrDefault(Function(e) e.Id = o.id)
                    If Not pre Is Nothing Then TryCast(Me.Datenmodel.Betriebsmittel.Pflanzenschutzmittel(.PSMittel?.Id), Betriebsmittel.PsMittel)?.WirkstoffListe.Remove(pre)
                Catch ex As Exception

                End Try
                ' When the cast yields no PsMittel, the null-conditional chain skips the Add.
                TryCast(Me.Datenmodel.Betriebsmittel.Pflanzenschutzmittel(.PSMittel?.Id), Betriebsmittel.PsMittel)?.WirkstoffListe?.Add(o)
            End If
        End With
        Return o
    End Function

    Public Class PSWirkstoffGehalt
        Inherits DatenElemetMaster

        Public Sub New(P As DatenMaster)
            parent = P
        End Sub

        Public Property Menge As Double

        Public Property Wirkstoff As PSWirkstoffe.PSwirkstoff

        Public Property PSMittel As Betriebsmittel.PsMittel

        ''' <summary>
        ''' The table column holds at most five characters.
        ''' </summary>
        Public Property Einheit As String
    End Class
End Class
End Namespace
