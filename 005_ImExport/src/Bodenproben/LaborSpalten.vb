Imports System.ComponentModel
Imports Datenmodel

Namespace Bodenproben
    ''' <summary>
    ''' Für die Auswahl bei der Agrarförderung der Bodenbeprobung. Auswahl aus dem Schlangnamen möglich.
    ''' </summary>
    Public Class AckerGLMapping 'Helferklasse für die Verwaltung 
        Inherits ViewModelMaster
        Property ProbenWert As String 'AG Text im Schlagnamen
        Property AktuellerAGTyp As Datenmodel.Stammdaten.StammdatenMaster.StammdatenElement 'Auswahl des passenden Stammdatenelements

    End Class

    Public Class BodenartMapping
        Inherits ViewModelMaster
        Property ProbenWert As String
        Property AktuelleBodenart As Datenmodel.Stammdaten.Bodenarten.Bodenart

    End Class
    Public Class BuSpalte
        Inherits ViewModelMaster
        Implements IDataErrorInfo
        Property Nummer As Integer 'Spaltennummer
        Property Name As String 'Spaltenname
        Property Werte As New List(Of String)
        Property Spalten As List(Of DBSpalte) 'Liste der möglichen Optionen für die Spalte
        Event SpaltenTypChanged()

        ''' <summary>
        ''' Setting it only refreshes the error mark; AktuelleSpalte itself is left unchanged.
        ''' </summary>
        Property Doppelt As Boolean 'True wenn für eine Spalte kein Typ mehr ausgewählt werden kann(es gibt die Option, also muss mindestens eine Spalte diesen Typ haben und ein doppeltes erlaubt es nicht)
            Get
                Return _Doppelt
            End Get
            Set(value As Boolean)
                _Doppelt = value
                ' Raising the change for AktuelleSpalte instead of Doppelt makes WPF query
                ' Item("AktuelleSpalte") again, so the error mark on the type selection appears or
                ' vanishes as soon as the duplicate flag changes.
                OnPropertyChanged("AktuelleSpalte") 'Änderung der Fehlermarkierung
            End Set
        End Property
        Public Property AktuelleSpalte As DBSpalte 'Aktueller Typ der Spalte
            Get
                Return _AktuelleSpalte

            End Get
            Set(value As DBSpalte)
                _AktuelleSpalte = value
                ' Only SpaltenTypChanged is raised here, no PropertyChanged for AktuelleSpalte;
                ' the error mark follows Doppelt, not this setter.
                RaiseEvent SpaltenTypChanged()
            End Set
        End Property

        ''' <summary>
        ''' An empty string means no error; only AktuelleSpalte is validated, and only the Doppelt
        ''' flag decides its message.
        ''' </summary>
        Default Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
            Get
                Dim ret As String = ""
                Select Case columnName
                    Case "AktuelleSpalte"
                        If Doppelt Then
                            Return "Spaltentyp mehrfach gewählt"
                        End If
                End Select
                Return ret
            End Get
        End Property

        ''' <summary>
        ''' Always empty: there is no object-level error, only the per-property one above.
        ''' </summary>
        Public ReadOnly Property [Error]() As String Implements IDataErrorInfo.Error
            Get
                Return ""
            End Get
        End Property
        Dim _Doppelt As Boolean
        Dim _AktuelleSpalte As DBSpalte
    End Class
    Public Class DBSpalte
        Property DisplayName As String 'Für die Anzeige
        Property DBName As String 'Für den Algorithmus
        Property SpaltenTyp As ColTyp 'ENUM Cloumntyp(in der Klasse Integer)
        Property IstReinElement As Boolean 'Wenn es kein Element ist, muss der zugehörige Gehalt auf Null gesetzt werden
        Property IstOxyd As Boolean 'P2O5 und K2O Gehalte müssen umgerechnet werden, wenn eine Opxydform ausgewählt wurde
        ''' <summary>
        ''' Spaltentypen, numeric, damit VB es als Integer behandelt werden kann.
        ''' </summary>
        Enum ColTyp 'Spaltentypen, numeric, damit VB es als Integer behandelt werden kann
            ''' <summary>
            ''' Values are set explicitly, so adding a new type does not shift the numbers of
            ''' existing ones.
            ''' </summary>
            Keine = 0
            Name = 1
            Nummer = 2
            Datum = 3
            PGehalt = 4
            P2O5Gehalt = 5
            KGehalt = 6
            K2OGehalt = 7
            MgGehalt = 8
            PKlasse = 9
            KKlasse = 10
            MgKlasse = 11
            pHWert = 12
            Kalkbedarf = 13
            CaKlasse = 14
            Humus = 15
            HumusKlasse = 16
            Ton = 17
            Bodenart = 18
            AGTyp = 19
        End Enum
    End Class
    ''' <summary>
    ''' Ab 2023 sind die Gehaltsangaben in Oxydform.
    ''' </summary>
    Public Class AgroLab
        Inherits BodenprobenMaster
        ''' <summary>
        ''' Wertet die Kopfzeile aus und trägt sich selbst die Spaltennummern bei
        ''' </summary>
        ''' <param name="Headers">Spaltenkopfzeile</param>
        Public Overrides Sub HeaderAnalyse(Headers() As String)
            Dim i As Integer = 0 'Zähler der Spalten
            For Each l As String In Headers
                ' Headers are trimmed before matching, so surrounding spaces from the file do not
                ' block a match. If two headers match the same type, the later column wins.
                Select Case l.Trim  'Sonderfall für AgroLab
                    Case "Befunddatum", "Pndatum", "Befunddat"
                        SpalteDatum = i
                    Case "Schlagbezeichnung", "Schlag", "Schlagbez" 'mehrere Name für gleiche Felder
                        SpalteName = i
                    Case "Schlag-Nr", "Schlagnr", "Probe-Nr" 'mehrere Name für gleiche Felder
                        SpalteNummer = i
                    Case "Nutzung"
                        SpalteNutztyp = i
                    Case "Bodenart: Kvrnung", "Bodenart", "Körnung" 'mehrere Name für gleiche Felder
                        SpalteBodenart = i
                    Case "Bodenart: Humusklasse", "Bodentyp", "Humusklasse" 'mehrere Name für gleiche Felder
                        SpalteHumusKlasse = i
                    Case "pH-Wert", "pH" 'mehrere Name für gleiche Felder
                        SpaltepHWert = i
                    Case "Gehaltsklasse Kalk/pH", "pHStufe", "G_K Kalk/pH" 'mehrere Name für gleiche Felder
                        SpalteCaKlasse = i
                    Case "Kalkbedarf (CaO)", "Kalkbed." 'mehrere Name für gleiche Felder
                        SpalteKalkbedarf = i
                    Case "Phosphor (P), mg/100g", "P" 'mehrere Name für gleiche Felder
                        SpaltePGehalt = i
                    ' A file may carry both a P and a P2O5 column; both indices are then set
                    ' independently.
                    Case "Phosphor (P2O5), mg/100g", "P2O5" 'mehrere Name für gleiche Felder 2023
                        SpalteP2O5Gehalt = i
                    Case "Gehaltsklasse Phosphor", "PStufe", "G_K P" 'mehrere Name für gleiche Felder
                        SpaltePKlasse = i
                    Case "Kalium (K), mg/100g", "K" 'mehrere Name für gleiche Felder
                        SpalteKGehalt = i
                    ' A file may carry both a K and a K2O column; both indices are then set
                    ' independently.
                    Case "Kalium (K2O), mg/100g", "K2O" 'mehrere Name für gleiche Felder 2023
                        SpalteK2OGehalt = i
                    Case "Gehaltsklasse Kalium", "KStufe", "G_K Ka" 'mehrere Name für gleiche Felder
                        SpalteKKlasse = i
                    Case "Magnesium (Mg), mg/100g", "Mg" 'mehrere Name für gleiche Felder
                        SpalteMgGehalt = i
                    Case "Gehaltsklasse Magnesium", "MgStufe", "G_K Mg" 'mehrere Name für gleiche Felder
                        SpalteMgKlasse = i
                End Select
                ' Counted for every header, matched or not, so i stays equal to the zero-based
                ' column position.
                i += 1
            Next
        End Sub

    End Class
    Public Class LaborGeier
        Inherits BodenprobenMaster
        Dim hatPHwert As Boolean 'Ist der pH Wert in dieser Probe angegeben
        Public Overrides Sub HeaderAnalyse(Headers() As String)
            ' Positions are fixed for this laboratory; the header row is only consulted for the
            ' optional pH column. Columns 2 and 6 are not mapped.
            SpalteDatum = 0
            SpalteNummer = 1
            SpalteName = 3
            SpalteNutztyp = 4
            SpalteBodenart = 5
            SpalteP2O5Gehalt = 7
            SpaltePKlasse = 8
            SpalteK2OGehalt = 9
            SpalteKKlasse = 10
            SpalteMgGehalt = 11
            SpalteMgKlasse = 12
            ' With fewer than 14 columns Headers(13) throws and the catch leaves SpaltepHWert
            ' untouched; ToLower accepts any capitalisation of "ph".
            Try 'Der Wert ist die Kopfzeile überprüfen auf pH-Wert in 13
                If Headers(13).ToLower = "ph" Then
                    SpaltepHWert = 13
                End If
            Catch ex As Exception
                'hier nichts Tun, die Probe hat keinen pH-Wert
            End Try
        End Sub


    End Class
    Public Class LaborLehle
        Inherits BodenprobenMaster
        Public Overrides Sub HeaderAnalyse(Headers() As String)
            ' The header row is not read at all; every position is fixed and no date column is
            ' set. Of the laboratories here, only this one sets ZellenTrimmen.
            ZellenTrimmen = True
            SpalteNummer = 0
            SpalteName = 3
            SpalteNutztyp = 4
            SpalteBodenart = 6
            SpalteBodenKlasse = 5
            SpaltepHWert = 7
            SpalteCaKlasse = 8
            SpalteKalkbedarf = 9
            SpalteP2O5Gehalt = 10
            SpaltePKlasse = 11
            SpalteK2OGehalt = 12
            SpalteKKlasse = 13
            SpalteMgGehalt = 14
            SpalteMgKlasse = 15

        End Sub


    End Class
    Public Class LufaNW
        Inherits BodenprobenMaster
        Public Overrides Sub HeaderAnalyse(Headers() As String)
            Dim i As Integer = 0
            For Each l As String In Headers
                ' Headers are not trimmed here, so a header with surrounding spaces matches no
                ' case and its column stays unmapped. A later duplicate header overwrites the
                ' earlier index.
                Select Case l 'Alle möglichen Kopfzeilen werden hier abgedeckt
                    Case "Probe-Nr", "Schlag-Nr."
                        SpalteNummer = i
                    Case "Schlagbez", "Schlagbezeichnung"
                        SpalteName = i
                    Case "Befunddat", "Befunddatum"
                        SpalteDatum = i
                    Case "Nutzung"
                        SpalteNutztyp = i
                    Case "Bodenart: Humusklasse"
                        SpalteHumusKlasse = i
                    Case "Körnung", "Bodenart: Kvrnung"
                        SpalteBodenart = i
                    Case "pH", "pH-Wert"
                        SpaltepHWert = i
                    Case "G_K Kalk/pH", "Gehaltsklasse Kalk/pH"
                        SpalteCaKlasse = i
                    Case "Kalkbed.", "Kalkbedarf (CaO)"
                        SpalteKalkbedarf = i
                    Case "P", "Phosphor (P), mg/100g"
                        SpaltePGehalt = i
                    Case "G_K P", "Gehaltsklasse Phosphor"
                        SpaltePKlasse = i
                    Case "K", "Kalium (K), mg/100g"
                        SpalteKGehalt = i
                    Case "G_K Ka", "Gehaltsklasse Kalium"
                        SpalteKKlasse = i
                    Case "Mg", "Magnesium (Mg), mg/100g"
                        SpalteMgGehalt = i
                    Case "G_K Mg", "Gehaltsklasse Magnesium"
                        SpalteMgKlasse = i
                End Select
                ' Counted for every header, matched or not, so i stays equal to the zero-based
                ' column position.
                i = i + 1
            Next
        End Sub

    End Class
End Namespace
