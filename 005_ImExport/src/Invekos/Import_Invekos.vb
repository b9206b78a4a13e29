' Maps the column headers of imported field files from several sources onto the column positions
' that the shared import base uses. Each class fixes DateiTyp to its source and overrides
' SpaltenZuordnen. That method walks the header array once and stores the zero-based index of each
' recognised column in an inherited field such as Jahr, Flaeche or Nummer. Headers that are not
' listed are skipped, and when two listed headers map to the same field, the one further right
' wins.
Imports EGIS.ShapeFileLib

Namespace Invekos
''' <summary>
''' Repräsentiert eine Veldatens-Import-Klasse
''' </summary>
Public Class Import_Sachsen
    Inherits ImportMaster

    Public Overrides Property DateiTyp As ShapeTyps = ShapeTyps.Sachsen

    Public Overrides Sub SpaltenZuordnen(KopfListe As String())
        ' Index of the FB_BEZEICH column, kept aside as a fallback for Name; -1 means the column
        ' was not found.
        Dim Fahrer As Integer = -1

        For a = 0 To KopfListe.Count() - 1
            Select Case KopfListe(a)

                Case "EXCHANGE_I"
                    ' Schlüssel keeps the header text itself, while Id keeps its position.
                    Schlüssel = KopfListe(a)
                    Id = a

                Case "BNR"
                    BetriebNummer = a

                Case "JAHR"
                    Jahr = a

                Case "SC_HA_CODE", "HKCODE_ANT"
                    Kultur = a

                ' Alternative spellings share one field; with SC_FLAE at index 3 and SC_FL_BRUT at
                ' index 7, Flaeche ends as 7.
                Case "SC_FLAE", "FLAECHE_AN", "SC_FL_BRUT"
                    Flaeche = a

                Case "FB_FLIK"
                    FLIK = a

                Case "Shape_STAr"
                    Nummer = a

                Case "SCHLAG_BEZ"
                    Name = a

                Case "FB_BEZEICH"
                    Fahrer = a

                Case "SCHLAG", "FELDSTCKNR", "SCHLAG_ID"
                    Nummer = a

                Case Else
                    Continue For
            End Select
        Next a

        ' FB_BEZEICH stands in only when Name is still -1 after the loop; if that header is also
        ' absent, Name stays -1.
        If Name = -1 Then Name = Fahrer
    End Sub

End Class

Public Class Import_Helm
    Inherits ImportMaster

    Public Overrides Property DateiTyp As ShapeTyps = ShapeTyps.Helm

    Public Overrides Sub SpaltenZuordnen(KopfListe As String())
        For a = 0 To KopfListe.Count() - 1
            Select Case KopfListe(a)
                Case "EJahr"
                    Jahr = a

                Case "SchlagBez"
                    Name = a

                Case "SchlagHa"
                    Flaeche = a

                Case "SchlagNr"
                    Nummer = a

                Case "polygonid"
                    Id = a
                    Schlüssel = KopfListe(a)

                Case Else
                    Continue For
            End Select
        Next a
    End Sub
End Class

''' <summary>
''' Repräsentiert eine Import-Klasse für Schleswig-Holstein
''' </summary>
Public Class Import_SH
    Inherits ImportMaster

    Public Overrides Property DateiTyp As ShapeTyps = ShapeTyps.SchleswigHolstein

    Public Overrides Sub SpaltenZuordnen(KopfListe As String())
        For a = 0 To KopfListe.Count() - 1

            Select Case KopfListe(a)
                Case "NUMMER"
                    Schlüssel = KopfListe(a)
                    Id = a
                    Nummer = a

                Case "NAME", "LAGE_BEZ"
                    Name = a

                Case "AKTFLAECHE"
                    Flaeche = a

                Case "NUTZ_CODE", "NCODE"
                    Kultur = a

                Case "V_NCODE"
                    VorKultur = a

                ' ID and NUMMER both set Schlüssel and Id, so whichever appears later in the
                ' header decides the key.
                Case "ID"
                    Schlüssel = KopfListe(a)
                    Id = a

                Case "SCHLAGNR"
                    Nummer = a

                Case "FLIK"
                    FLIK = a

            End Select
        Next a
    End Sub
End Class

''' <summary>
''' Repräsentiert eine Import-Klasse für Google (KMZ)-Daten
''' </summary>
Public Class Import_GoogleKMZ
    Inherits ImportMaster

    Public Overrides Property DateiTyp As ShapeTyps = ShapeTyps.GoogleKMZ

    Public Overrides Sub SpaltenZuordnen(KopfListe As String())
        ' Headers are ignored; only the key name is fixed, and Id and the other indexes are left
        ' untouched.
        Schlüssel = "number"
    End Sub
End Class

Public Class Import_TH
    Inherits ImportMaster

    Public Overrides Property DateiTyp As ShapeTyps = ShapeTyps.Thüringen

    ''' <summary>
    ''' Only the year, key and area columns are mapped for this source.
    ''' </summary>
    Public Overrides Sub SpaltenZuordnen(KopfListe As String())
        For a = 0 To KopfListe.Count() - 1

            Select Case KopfListe(a)
                Case "GEOWD_ANTJ"
                    Jahr = a
                Case "GEOWD_ID"
                    Schlüssel = KopfListe(a)
                    Id = a
                Case "GEOWD_GEO_"
                    Flaeche = a
            End Select
        Next a
    End Sub

End Class
End Namespace
