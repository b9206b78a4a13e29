' Holds a fixed table of work goals, each tying an id to an Arbeitsgang code, a Grund code and a
' display name. The constructor fills the inherited MapObject through the private Add, keyed by
' id, so the whole table exists as soon as an instance is built.
Namespace Stammdaten

    Public Class Arbeitsziele
        Inherits StammdatenMaster


        Public Class Arbeitsziel
            Inherits StammdatenMaster.StammdatenElement

            Public Property Arbeitsgang As Integer
            Public Property Grund As Integer

            ''' <summary>
            ''' Id and Name are members inherited from the base element; only Arbeitsgang and Grund
            ''' are declared in this class.
            ''' </summary>
            Public Sub New(ByVal id As Integer, ByVal arbeitsgang As Integer, ByVal grund As Integer, ByVal name As String)
                Me.Id = id
                Me.Arbeitsgang = arbeitsgang
                Me.Grund = grund
                Me.Name = name
            End Sub

        End Class

        ''' <summary>
        ''' Ids run in blocks per Arbeitsgang, and the same Grund and name recur under different
        ''' Arbeitsgang codes: Grund 4 is id 1001 under 8072001 and id 1011 under 8072002. A Grund
        ''' alone therefore does not identify a single entry.
        ''' </summary>
        Public Sub New()
            Me.Add(1001, 8072001, 4, "Entfernung Apfelwicklerbefall")
            Me.Add(1002, 8072001, 32, "Entfernung Fruchtmumien Lagerkrankheiten")
            Me.Add(1003, 8072001, 2, "Entfernung schorfbefallener Früchte")
            Me.Add(1004, 8072001, 512, "Entfernung Sägewespe-Befall")

            Me.Add(1011, 8072002, 4, "Entfernung Apfelwicklerbefall")
            Me.Add(1012, 8072002, 32, "Entfernung Fruchtmumien Lagerkrankheiten")
            Me.Add(1013, 8072002, 2, "Entfernung schorfbefallener Früchte")
            Me.Add(1014, 8072002, 512, "Entfernung Sägewespe-Befall")

            Me.Add(1021, 8072009, 1, "Qualitätserhalt")
            Me.Add(1022, 8072009, 64, "Entfernung Befallsstellen Feuerbrand")
            Me.Add(1023, 8072009, 256, "Entfernung Mehltau")

            Me.Add(1031, 8072010, 1, "Qualitätserhalt")
            Me.Add(1032, 8072010, 64, "Entfernung Befallsstellen Feuerbrand")
            Me.Add(1033, 8072010, 256, "Entfernung Mehltau")

            Me.Add(1051, 325, 2, "Reduktion Askosporenpotential Schorf")
            Me.Add(1052, 330, 2, "Reduktion Askosporenpotential Schorf")

            Me.Add(2012, 335, 0, "")
            Me.Add(2013, 335, 1, "alternierend")

            ' For Arbeitsgang 345, the Grund 3 entry is named by joining the texts of Grund 1 and
            ' Grund 2.
            Me.Add(2000, 345, 0, "")
            Me.Add(2001, 345, 1, "alternierend")
            Me.Add(2002, 345, 2, "Mulchgut auf den Baumstreifen aufgebracht")
            Me.Add(2003, 345, 3, "alternierend Mulchgut auf den Baumstreifen aufgebracht")
        End Sub

        Private Sub Add(ByVal id As Integer, ByVal arbeitsgang As Integer, ByVal grund As Integer, ByVal name As String)
            Me.MapObject.Add(id, New Arbeitsziel(id, arbeitsgang, grund, name))
        End Sub

    End Class

End Namespace
