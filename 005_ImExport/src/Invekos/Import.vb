' Maps the header row of an imported field table to column positions, with one subclass per source
' layout identified by ShapeTyps. Each subclass's SpaltenZuordnen walks the header names and
' writes each matching index into the shared integer fields of ImportMaster. It also sets the key
' column name in Schlüssel or Schlüssel2 and flags such as HatZweiAttributte or IstVorlage. The
' index fields are only meaningful after SpaltenZuordnen has run. KulturUmschluesseln then remaps
' crop codes, returning them unchanged unless a subclass overrides it.
Imports Datenmodell

Namespace Invekos
	Public MustInherit Class ImportMaster
		'Pflicht Spalten
		Public Id As Integer = -1
		Public Name As Integer = -1
		Public Flaeche As Integer = -1
		Public GeoID As Integer = -1

		'Optionale Spalten
		Public Datum As Integer = -1
		Public FLIK As Integer = -1
        Public Jahr As Integer = -1
        Public Kultur As Integer = -1
        Public Nummer As Integer = -1
		Public Ansaatjahr As Integer = -1
		Public BetriebNummer As Integer = -1
        Public VorKultur As Integer = -1
        Public ID2 As Integer = -1

        Public UnterNr As Integer = -1
        Public KulturKombi As Integer = -1
        Public Ausschluss As Integer = -1
		Public WasserErosion As Integer = -1
		Public NKulisse As Integer = -1
		Public PKulisse As Integer = -1
		Public UsePrjFile As Boolean


		Protected Sub New()
		End Sub

		Public Property FlächenFaktor As Double = 1
		Public IstVorlage As Boolean
        Public HatZweiAttributte As Boolean

		''' <summary>
		''' Receives the whole header row and fills the index fields from it. When a name occurs
		''' twice, the later position overwrites the earlier one.
		''' </summary>
		Public MustOverride Sub SpaltenZuordnen(ByVal KopfListe As String())

		Public HatNameNummmerKombi As Boolean

		Public AutoSchlagNummern As Boolean = False
        ''' <summary>
        ''' Keeps this default only when the subclass finds no key column in the header.
        ''' </summary>
        Public Schlüssel As String = "S_NR"
        Public Schlüssel2 As String
		Public IstNeuesFormat As Boolean

		''' <summary>
		''' The base version returns the code unchanged; Import_HE overrides it.
		''' </summary>
		Public Overridable Function KulturUmschluesseln(ByVal Id As Integer) As Integer
            Return Id
		End Function

		''' <summary>
		''' Each subclass sets this in its constructor, so the layout type is fixed when the object
		''' is created.
		''' </summary>
		Public MustOverride Property DateiTyp() As ShapeTyps
	End Class

	Public Class Import_Austria
		Inherits ImportMaster

        Public Sub New()
            DateiTyp = ShapeTyps.Österreich
        End Sub

		Public Overrides Property DateiTyp As ShapeTyps

        Public Overrides Sub SpaltenZuordnen(ByVal KopfListe As String())
            ' Matching is exact and case-sensitive, so header names that differ only in case stay
            ' at -1.
            For i = 0 To KopfListe.Count - 1
                Select Case KopfListe(i)
                    Case "FSNAME" : Name = i
                    ' FSNR serves as the primary key Id and as Nummer at the same time.
                    Case "FSNR" : Nummer = i : Schlüssel = KopfListe(i) : Id = i
                    ' An SLNR column marks a second key attribute; UnterNr and ID2 both point to
                    ' it.
                    Case "SLNR" : HatZweiAttributte = True : Schlüssel2 = KopfListe(i) : UnterNr = i : ID2 = i
                    Case "SNAR_CODE", "SNART_CODE" : Kultur = i
                    Case "FART" : Jahr = i
                    Case "FLAECHE_NE" : Flaeche = i
                End Select
            Next
        End Sub
    End Class

    Public Class Import_BB
        Inherits ImportMaster

        Public Sub New()
            DateiTyp = ShapeTyps.Brandenburg
        End Sub

        Public Overrides Property DateiTyp As ShapeTyps

        Public Overrides Sub SpaltenZuordnen(ByVal KopfListe As String())
            For i = 0 To KopfListe.Count - 1
                Select Case KopfListe(i)
                    ' A PARZ_NR column later in the header overwrites Nummer, so Nummer ends up at
                    ' whichever of these columns comes last.
                    Case "LFDNR", "NUMMER" : Schlüssel = KopfListe(i) : Id = i : Nummer = i
                    Case "PARZ_NAME", "NAME" : Name = i
                    Case "PARZ_FL_NE", "AKTFLAECHE" : Flaeche = i
                    Case "BTNR" : BetriebNummer = i
                    Case "NU_CODE", "NUTZ_CODE" : Kultur = i
                    Case "FB_FLIK" : FLIK = i
                    Case "PARZ_NR" : Nummer = i
                    Case "ANTRAGSJAH" : Jahr = i
                End Select
            Next
        End Sub
    End Class

    Public Class Import_BW
		Inherits ImportMaster

        Public Sub New()
            DateiTyp = ShapeTyps.BadenWürttemberg
        End Sub

        Public Overrides Property DateiTyp As ShapeTyps

        Public Overrides Sub SpaltenZuordnen(ByVal KopfListe As String())
            Dim HatNebenKultur As Boolean
            For i = 0 To KopfListe.Count - 1
                Select Case KopfListe(i)
                    Case "object_id", "geo_id" : Schlüssel = KopfListe(i) : Id = i
                    Case "datum", "dat_bearb" : Datum = i
                    Case "bemerkung" : Name = i
                    ' Header order matters here: for [bez, flaeche_ha], HatNebenKultur is already
                    ' set and IstVorlage stays False. For [flaeche_ha, bez], IstVorlage becomes
                    ' True and is never reset.
                    Case "bez" : Name = i : HatNebenKultur = True
                    Case "flaeche" : Flaeche = i
                    Case "flaeche_ha" : Flaeche = i : If Not HatNebenKultur Then IstVorlage = True
                End Select
            Next
        End Sub
    End Class

    Public Class Import_BY
		Inherits ImportMaster

        Public Sub New()
            DateiTyp = ShapeTyps.Bayern
        End Sub

        Public Overrides Property DateiTyp As ShapeTyps

        Public Overrides Sub SpaltenZuordnen(ByVal KopfListe As String())
            For i = 0 To KopfListe.Count - 1
                ' Names are trimmed before matching, but Schlüssel and Schlüssel2 store the
                ' untrimmed header text.
                Select Case KopfListe(i).Trim
                    Case "FID" : FLIK = i
                    Case "FSNr" : Nummer = i : Schlüssel = KopfListe(i) : Id = i
                    Case "Schlag" : HatZweiAttributte = True : Schlüssel2 = KopfListe(i) : ID2 = i : UnterNr = i
                    Case "Name" : Name = i
                    Case "Flaeche", "LFlaeche" : Flaeche = i
                    Case "Nutzung" : Kultur = i
                    Case "Jahr" : Jahr = i
                End Select
            Next

        End Sub
    End Class

    Public Class Import_Einfach
        Inherits ImportMaster

        Public Sub New()
            DateiTyp = ShapeTyps.Einfach
        End Sub

        Public Overrides Property DateiTyp As ShapeTyps
        ''' <summary>
        ''' Only the first column is used, both as the key and as the name. An empty array raises an
        ''' IndexOutOfRangeException.
        ''' </summary>
        Public Overrides Sub SpaltenZuordnen(KopfListe() As String)
            Schlüssel = KopfListe(0)
            Id = 0
            Name = 0
        End Sub

    End Class


    Public Class Import_HE
		Inherits ImportMaster

        Public Sub New()
            DateiTyp = ShapeTyps.Hessen
        End Sub

        Public Overrides Property DateiTyp As Datenmodell.ShapeTyps

        Public Overrides Sub SpaltenZuordnen(ByVal KopfListe As String())
            For i = 0 To KopfListe.Count - 1
                Select Case KopfListe(i)
                    ' A geowd_id column switches to fixed positions and stops the scan. Any fields
                    ' matched before it and not set by Spalten24 keep their values.
                    Case "geowd_id" : Spalten24() : Exit For
                    Case "ID", "uuid", "haupt_sn" : Schlüssel = KopfListe(i) : Id = i
                    ' Serves as both key and Nummer; a later SCHLAGNR or schlagnr column
                    ' overwrites Nummer.
                    Case "schlagnr_a" : Schlüssel = KopfListe(i) : Id = i : Nummer = i
                    Case "NCODE", "nzng_akt", "nzng_aktue" : Kultur = i
                    Case "V_NCODE", "ncode_vo", "ncode_vorj" : VorKultur = i
                    Case "B_BEANTR_G", "BEANTR_GRO", "beantr_g", "netto_groe" : Flaeche = i
                    Case "SCHLAGNR", "schlagnr" : Nummer = i
                    Case "FLIK", "flik_akt", "flik_aktue" : FLIK = i
                    Case "LAGE_BEZ", "lage_bez" : Name = i
                    Case "ansaatja" : Ansaatjahr = i
                    Case "updated_", "update_at" : Datum = i
                    Case "ajahr_ak", "ajahr_aktu" : Jahr = i
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Sets the key name and positions directly, ignoring the actual header text, and marks
        ''' that name and number are combined.
        ''' </summary>
        Private Sub Spalten24()
            Schlüssel = "geowd_revc" : Id = 31 : Flaeche = 15 : Name = 27
            Jahr = 42
            HatNameNummmerKombi = True
        End Sub

        Public Overrides Function KulturUmschluesseln(ByVal Id As Integer) As Integer

            ' The checks run in sequence: 459 becomes 451, and both 601 and 602 become 600. Every
            ' other code passes through unchanged.
            If Id = 459 Then Id = 451
            If Id = 602 Then Id = 600
            If Id = 601 Then Id = 600

            Return Id

        End Function
	End Class
End Namespace
