' Holds spray nozzles in DuesenListe, keyed by Guid, and maps them to tblPSMDüsen. Each nozzle
' refers to its Maschine through the GeräteID column. ElementIsCreated adds each loaded nozzle to
' that machine's own DuesenListe, so the machine lists its nozzles.
Namespace GrundDaten
Public Class SpritzDuesen
    Inherits DatenMaster
    Property DuesenListe As New ObservableDictionary(Of Guid, SpritzDuese)

    Sub New(Datenmodel As Daten)
        MyBase.New(Datenmodel)
        Variablenname = "DuesenListe"
        MyType = GetType(SpritzDuese)
        _datenArt = Stuff.KeyFunktionen.UUIDArt.SpritzDüse
        Tabelle = New Datenbank.Tabelle(Me, "SpritzDuese", "tblPSMDüsen",
        New Dictionary(Of String, Spalte) From {
            {"Id", New Spalte("DüsenID", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Maschine)},
            {"geloescht", New Spalte("Ausblenden", Datenbank.DatenArt.BOOL)},
            {"Fabrikat", New Spalte("Hersteller", Datenbank.DatenArt.VARCHAR(30))},
            {"NennWeite", New Spalte("Bezeichnung", Datenbank.DatenArt.VARCHAR(30))},
            {"Maschine", New Spalte("GeräteID", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Maschine, "Id")},
          {"Abdriftklasse", New Spalte("Abdriftklasse", Datenbank.DatenArt.INT)},
            {"Standard", New Spalte("Standart", Datenbank.DatenArt.BOOL)}
        })
    End Sub

    ''' <summary>
    ''' A nozzle without a Maschine is returned as Nothing instead of the element. Otherwise the
    ''' machine's list is created on first use, and an existing entry with the same Id is swapped
    ''' out before adding, so a reload keeps one entry per Id.
    ''' </summary>
    Protected Overrides Function ElementIsCreated(o2 As Object, row As DataRow) As Object
        Dim _duese As SpritzDuese = o2
        If _duese.Maschine Is Nothing Then
            Return Nothing
        End If
        If _duese.Maschine.DuesenListe Is Nothing Then _duese.Maschine.DuesenListe = New ObjectModel.ObservableCollection(Of SpritzDuese)
        Dim alteDuese = _duese.Maschine.DuesenListe.FirstOrDefault(Function(e) e.Id = _duese.Id)
        If alteDuese IsNot Nothing Then
            _duese.Maschine.DuesenListe.Remove(alteDuese)
        End If
        _duese.Maschine.DuesenListe.Add(_duese)
        Return _duese
    End Function

    Class SpritzDuese
        Inherits DatenElemetMaster

        Sub New(P As DatenMaster)
            parent = P
        End Sub

        ''' <summary>
        ''' Joins Fabrikat and NennWeite with a space, for example Fabrikat "X" and NennWeite "02"
        ''' give "X 02"; if either part is missing, a leading or trailing space remains.
        ''' </summary>
        ReadOnly Property Name As String
            Get
                Return $"{Fabrikat} {NennWeite}"
            End Get
        End Property

        Property NennWeite As String

        Property Fabrikat As String

        Property Abdriftklasse As Integer

        Property Standard As Boolean

        Property Maschine As Maschinen.Maschine
    End Class
End Class
End Namespace
