' Maps the header row of an import table to column positions, with one ImportMaster subclass for
' each source format, tagged by its DateiTyp value. Each SpaltenZuordnen override walks the header
' names from left to right. It stores the index of each recognized name in fields inherited from
' ImportMaster, such as Id, Nummer, Name, Flaeche and Kultur, and keeps the matched header text in
' Schlüssel. Assignment happens inside the loop, so when two recognized headers target the same
' field, the rightmost one wins. Unlisted headers are ignored and leave their field as
' ImportMaster left it.
Imports System.Windows.Forms
Imports Datenmodell
Imports MapViewer
Imports ShapeFileLib
Namespace Invekos
''' <summary>
''' Importieren JohnDeere
''' <para>Spalten zuordnen.....</para>
''' </summary>
Public Class Import_JohnDeere
    Inherits ImportMaster

    Public Overrides Property DateiTyp As ShapeTyps = ShapeTyps.JohnDeere
    'Matching
    ''' <summary>
    ''' Spalten zuordnen
    ''' </summary>
    ''' <param name="KopfListe">Die Kopfzeiele, welche die Spaltennamen enthält</param>
    Public Overrides Sub SpaltenZuordnen(KopfListe() As String)
        'Sparten zuordnen
        For i = 0 To KopfListe.Count - 1
            ' Both ID and FIELD_ID feed the key. If a table has both, the later column becomes Id
            ' and its header text becomes Schlüssel.
            Select Case KopfListe(i)
                Case "ID", "FIELD_ID"
                    Schlüssel = KopfListe(i)
                    Id = i
                Case "NUMMER", "NAME", "FIELD_NAME"
                    'SchlagName
                    If KopfListe(i) = "NUMMER" Then
                        Nummer = i
                    Else
                        Name = i
                    End If
                Case "FLAECHE"
                    'Fläche
                    Flaeche = i
            End Select
        Next
    End Sub
End Class
Public Class Import_MV
    Inherits ImportMaster

    Public Overrides Property DateiTyp As ShapeTyps = ShapeTyps.MecklenburgVorpommern
    ''' <summary>
    ''' 'Mecklenburg Vorpommern
    ''' </summary>
    Public Overrides Sub SpaltenZuordnen(KopfListe() As String)
        'Tabelle prüfen
        For i = 0 To KopfListe.Count - 1

            ' LFDNR and NUMMER both claim Id and Schlüssel. With LFDNR at index 0 and NUMMER at
            ' index 3, the result is Id = 3 and Schlüssel = "NUMMER".
            Select Case KopfListe(i)

                Case "LFDNR"
                    'Kein Name und BetriebNr
                    Id = i : Schlüssel = KopfListe(i)
                ' Only a NUMMER column switches UsePrjFile on. The Sachsen-Anhalt mapping below is
                ' otherwise identical but does not set it.
                Case "NUMMER"
                    'Volle Nummer
                    Id = i : Nummer = i : Schlüssel = KopfListe(i) : UsePrjFile = True
                Case "PARZ_NAME", "NAME"
                    Name = i
                Case "PARZ_FL_NE", "FLAECHE"
                    Flaeche = i
                Case "BTNR"
                    BetriebNummer = i
                Case "NU_CODE", "NUTZ_CODE"
                    'Kultur
                    Kultur = i
                Case "FB_FLIK"
                    FLIK = i
                ' PARZ_NR also writes Nummer, so whichever of NUMMER and PARZ_NR comes later in
                ' the header decides Nummer, while Id stays on NUMMER.
                Case "PARZ_NR"
                    Nummer = i
                Case "ANTRAGSJAH"
                    Jahr = i
            End Select
        Next
    End Sub
End Class

Public Class Import_NDS
    Inherits ImportMaster

    Public Overrides Property DateiTyp As ShapeTyps = ShapeTyps.Niedersachsen
    ''' <summary>
    ''' Niedersachsen
    ''' </summary>
    Public Overrides Sub SpaltenZuordnen(KopfListe() As String)
        For i = 0 To KopfListe.Count - 1

            ' Only four headers are recognized here, so this mapping assigns no Name, Flaeche or
            ' Kultur positions.
            Select Case KopfListe(i)
                Case "OBJEKT_ID"
                    'Objekt Id
                    Id = i : Schlüssel = KopfListe(i)
                Case "FLIK"
                    'FLIK
                    FLIK = i
                Case "SCHLAG_NR"
                    'Nummer
                    Nummer = i
                Case "JAHR"
                    'Jahr
                    Jahr = i
            End Select
        Next
    End Sub
End Class

Public Class Import_NRW
    Inherits ImportMaster

    Public Overrides Property DateiTyp As ShapeTyps = ShapeTyps.NordrheinWestfalen
    'Matching
    Public Overrides Sub SpaltenZuordnen(KopfListe() As String)
        '-----------------------------NRW------------------------------------------
        FlächenFaktor = 10000
        ' FlächenFaktor is set to 10000 just above, before any header is examined, so it holds for
        ' every import of this type whatever columns are present.
        For i = 0 To KopfListe.Count - 1

            Select Case KopfListe(i)
                ' SCHLAGNR serves as number, key and Id at once, and no other header in this
                ' mapping sets Id.
                Case "SCHLAGNR"
                    'Nummer, Schlüssel und Id
                    Nummer = i : Schlüssel = KopfListe(i) : Id = i
                Case "SCHLAGBEZ"
                    'Name
                    Name = i
                Case "FLIK"
                    'FLIK Spalte
                    FLIK = i
                Case "FLNETTO"
                    'Fläche
                    Flaeche = i
                ' CODENUTZ and NUTZBEZ go to separate fields, Kultur and KulturKombi, so a table
                ' can supply both the single crop code and the crop-combination name.
                Case "CODENUTZ"
                    'Kultur Einzelkultur oder erste Kultur
                    Kultur = i
                Case "NUTZBEZ"
                    'Kultur bei Kulturartenkombination
                    KulturKombi = i
                Case "WJAHR", "WIRTSCHAFT"
                    'Jahr
                    Jahr = i
            End Select
        Next
    End Sub

End Class
''' <summary>
''' Importieren QGIS
''' </summary>
Public Class Import_QGSI
    Inherits ImportMaster

    Public Overrides Property DateiTyp As ShapeTyps = ShapeTyps.QGSI
    ''' <summary>
    ''' QGSI
    ''' </summary>
    Public Overrides Sub SpaltenZuordnen(KopfListe() As String)
        For i = 0 To KopfListe.Count - 1
            ' Headers are trimmed before matching, so a padded name such as " id" still reaches
            ' its case. No other mapping here trims.
            Dim spalte As String = KopfListe(i).Trim
            Select Case spalte
                Case "id", "Name", "name", "SchlagName"
                    ' Lowercase id is the only header that sets Id, Nummer and Schlüssel in this
                    ' mapping. The three name variants all map to Name, so the last one in the
                    ' header wins.
                    If spalte = "id" Then
                        Nummer = i : Schlüssel = KopfListe(i) : Id = i
                    Else
                        Name = i
                    End If
                Case "SchlagNr", "number"
                Case "farmedarea"
                    'Fläche
                    Flaeche = i
            End Select
        Next
    End Sub

End Class
Public Class Import_RLP
    Inherits ImportMaster

    Public Overrides Property DateiTyp As ShapeTyps = ShapeTyps.RheinlandPfalz
    'Matching
    ''' <summary>
    ''' RP
    ''' </summary>
    Public Overrides Sub SpaltenZuordnen(KopfListe() As String)
        '-----------------------------Rheinland Pfalz------------------------------------------
        Dim bnr15 As Boolean
        ' Like the NRW mapping, this sets FlächenFaktor to 10000 unconditionally before scanning
        ' the headers.
        FlächenFaktor = 10000
        For i = 0 To KopfListe.Count - 1

            Select Case KopfListe(i)
                Case "id", "ID"
                    Id = i : Schlüssel = KopfListe(i)
                ' BNR15 assigns no column. It only raises the local flag that the slnr case reads
                ' afterwards.
                Case "BNR15"
                    bnr15 = True
                Case "jahr", "JAHR"
                    'Jahr
                    Jahr = i
                Case "slfl", "SLFL", "SCHLAGFLAE", "FLAECHE"
                    'Fläche
                    Flaeche = i
                Case "nuar", "NUAR", "KTA_AJ", "KULTURART"
                    'Kultur
                    Kultur = i
                ' The flag is true only if BNR15 stood to the left, so order matters. Headers
                ' {BNR15, SLNR} give Id = 1 and Schlüssel = "SLNR", while {SLNR, BNR15} leave Id
                ' to an id or SCHLAGNR column. Nummer is set either way.
                Case "slnr", "SLNR"
                    'kann leztlich nur über Parzelle Nr. zugerechnet werden
                    If bnr15 Then
                        Id = i : Schlüssel = KopfListe(i)
                    End If
                    Nummer = i

                ' SCHLAGNR sets Id, Nummer and Schlüssel together and, if it appears after id or
                ' slnr, overrides the values they set.
                Case "SCHLAGNR"
                    'Schlapnummer  und Schlüssel
                    Id = i : Nummer = i : Schlüssel = KopfListe(i)
                Case "KTA_VJ"
                    'Vor Kultur
                    VorKultur = i
                Case "suna"
                    'Ausschluss
                    Ausschluss = i
                Case "erosion"
                    'Wasser Erosion
                    WasserErosion = i
                Case "PHOSPHAT"
                    'pkulisse
                    PKulisse = i
                Case "NITRAT"
                    'nkulisse
                    NKulisse = i
            End Select
        Next
    End Sub

End Class
Public Class Import_SaAnhalt
    Inherits ImportMaster

    Public Overrides Property DateiTyp As ShapeTyps = ShapeTyps.Sachsenanhalt
    'Matching
    Public Overrides Sub SpaltenZuordnen(KopfListe() As String)
        'Tabelle prüfen
        For i = 0 To KopfListe.Count - 1

            ' Same header mapping as Import_MV except that NUMMER does not set UsePrjFile. LFDNR
            ' and NUMMER again compete for Id and Schlüssel by position.
            Select Case KopfListe(i)
                Case "LFDNR"
                    'Kein Name und BetriebNr
                    Id = i : Schlüssel = KopfListe(i)
                Case "NUMMER"
                    'Volle Nummer
                    Id = i : Schlüssel = KopfListe(i) : Nummer = i
                Case "PARZ_NAME", "NAME"
                    Name = i
                Case "PARZ_FL_NE", "FLAECHE"
                    Flaeche = i
                Case "BTNR"
                    BetriebNummer = i
                Case "NU_CODE", "NUTZ_CODE"
                    'Kultur
                    Kultur = i
                Case "FB_FLIK"
                    FLIK = i
                Case "PARZ_NR"
                    Nummer = i
                Case "ANTRAGSJAH"
                    Jahr = i
            End Select
        Next
    End Sub
End Class
Public Class Import_Saar
    Inherits ImportMaster

    Public Overrides Property DateiTyp As ShapeTyps = ShapeTyps.Saarland
    'Matching
    ''' <summary>
    ''' Saar
    ''' </summary>
    Public Overrides Sub SpaltenZuordnen(KopfListe() As String)
        '-----------------------------Saarland------------------------------------------
        For i = 0 To KopfListe.Count - 1

            ' Only the ID column sets Id and Schlüssel. SCHLAGNR and K_SCHLAGNR both go to Nummer,
            ' so the later of the two wins.
            Select Case KopfListe(i)
                Case "FLIK"
                    'FLIK
                    FLIK = i
                Case "SCHLAGNR", "K_SCHLAGNR"
                    'SchlagNummer
                    Nummer = i
                Case "JAHR"
                    'Jahr
                    Jahr = i
                ' The GR header is taken as the area column, and unlike the NRW and
                ' Rheinland-Pfalz mappings, FlächenFaktor is not set here.
                Case "GR"
                    'Fläche
                    Flaeche = i
                Case "NCODE"
                    'Kultur
                    Kultur = i
                Case "VNCODE"
                    'VorKultur
                    VorKultur = i
                Case "LAGE_BEZ"
                    'Name
                    Name = i
                Case "ID"
                    Id = i : Schlüssel = KopfListe(i)
            End Select
        Next
    End Sub

End Class

End Namespace
