' Defines a catalogue of measurement units keyed by numeric id. Each unit carries a type, a scale
' factor relative to the factor-1 unit of its kind (l, kg, Korn, Pfl., Stk.) and flags for the
' areas it may be offered in. The Einheiten constructor fills the inherited MapObject through
' AddEH. The default property filters that map by area, and getEinheit looks units up by name or
' id. DosierEH adds quantity conversion by multiplying with the source factor and dividing by the
' target factor, while PreisEH only inherits the same catalogue.
Namespace Stammdaten
    Public Class DosierEH
        Inherits Einheiten

        ''' <summary>
        ''' Converts through the factor-1 unit. 500 ml to l gives 500 * 0.001 = 0.5, then 0.5 / 1 =
        ''' 0.5, and 2 dt to kg gives 2 * 100 / 1 = 200. Only the two factors enter the result.
        ''' </summary>
        Public Overloads Function CovertMenge(value As Double, MittelEH As Einheit, ZielEH As Einheit) As Double
            Dim Basisvalue As Double = value * MittelEH.Faktor
            Return Basisvalue / ZielEH.Faktor
        End Function
        Public Overloads Function CovertMenge(value As Double, MittelEH As Einheit, ZielEH As String) As Double
            ' Looks the target up by exact name among all registered units. Unlike
            ' getEinheit(String), a name that is not found raises an exception instead of falling
            ' back to the '?' unit.
            Dim ZielEinheit As Einheit = MapObject.Values.FirstOrDefault(Function(e) e.Name = ZielEH)
            If ZielEinheit Is Nothing Then
                Throw New Exception("Einheit nicht vorhanden!")
            End If
            Return CovertMenge(value, MittelEH, ZielEinheit)
        End Function
        Public Overloads Function CovertMenge(value As Double, MittelEH As Einheit, ZielEH As Integer) As Double
            ' Resolves the target by id through getEinheit, and the Nothing check raises the same
            ' exception as the name overload when the lookup yields no unit.
            Dim E As Einheit = getEinheit(ZielEH)
            If E Is Nothing Then
                Throw New Exception("Einheit nicht vorhanden!")
            End If
            Return CovertMenge(value, MittelEH, E)
        End Function


    End Class
    Public Class PreisEH
        Inherits Einheiten

        ''' <summary>
        ''' The empty constructor still runs the Einheiten constructor implicitly, so a PreisEH
        ''' holds the full unit catalogue.
        ''' </summary>
        Public Sub New()
        End Sub

    End Class
    Public Class Einheiten
        Inherits StammdatenMaster
        ''' <summary>
        ''' Selects the subset EinheitenListe returns. Most areas are driven by the per-unit flags,
        ''' while Ernte and ErnteGemuese use fixed id lists.
        ''' </summary>
        Public Enum EinheitBereich
            Saatgut = 0
            MDuenger = 1
            WDuenger = 2
            PSMittel = 3
            Ernte = 4
            ErnteGemuese = 5
            Kontrolle = 6
        End Enum

        Public Class Einheit
            Inherits StammdatenElement
            ''' <summary>
            ''' Several names are aliases that share the numeric value of another member, for
            ''' example Liter equals Volumen and Kilogramm equals Gewicht, so comparisons cannot
            ''' tell an alias apart from that member.
            ''' </summary>
            Public Enum EinheitTyp
                Unbekannt = 0
                Gewicht = 1
                Volumen = 2
                Korn = 3
                Pflanzen = 4
                EH = 5
                Kontrolle = 6
                Anzahl = 7
                Liter = Volumen
                Gramm = Gewicht
                Kilogramm = Gewicht
                Stueck = Anzahl
                St = Anzahl
                Prozent = Kontrolle
            End Enum
            Public EHTyp As EinheitTyp
            ''' <summary>
            ''' True only for volume units, which includes values set through the Liter alias
            ''' because it has the same value.
            ''' </summary>
            Public ReadOnly Property istFluessig As Boolean
                Get
                    If EHTyp = EinheitTyp.Volumen Then
                        Return True
                    End If
                    Return False
                End Get
            End Property

            ''' <summary>
            ''' Scale relative to the factor-1 unit of the same kind, for example ml 0.001 and hl
            ''' 100 against l. DosierEH multiplies by the source factor and divides by the target
            ''' factor.
            ''' </summary>
            Public Property Faktor As Double

            ''' <summary>
            ''' Each flag feeds one EinheitBereich case in EinheitenListe: SaatgutEH to Saatgut,
            ''' PSEH to PSMittel, MDEH to MDuenger, WDEH to WDuenger and KoEH to Kontrolle.
            ''' </summary>
            Friend SaatgutEH As Boolean
            Friend PSEH As Boolean
            Friend MDEH As Boolean
            Friend WDEH As Boolean
            Friend KoEH As Boolean

            ' Konstruktor
            Public Sub New(id As Integer, name As String, Einheit As EinheitTyp, Faktor As Double, saatgut As Boolean, ps As Boolean, md As Boolean, wd As Boolean, ko As Boolean)
                Me.Id = id
                Me.Name = name
                Me.Faktor = Faktor
                EHTyp = Einheit
                SaatgutEH = saatgut
                PSEH = ps
                MDEH = md
                WDEH = wd
                KoEH = ko
            End Sub
        End Class


        Public Sub New()
            ' The arguments after the factor are the area flags in the order Saatgut, PS, MD, WD,
            ' Ko. The '?' unit with id 0 is the fallback getEinheit(String) returns for unknown
            ' names.
            AddEH(0, "?", Einheit.EinheitTyp.Unbekannt, 1, True, True, True, True, False)
            AddEH(3, "ml", Einheit.EinheitTyp.Volumen, 0.001, False, True, False, False, False)
            AddEH(1, "l", Einheit.EinheitTyp.Volumen, 1, False, True, True, False, False)
            AddEH(23, "hl", Einheit.EinheitTyp.Volumen, 100, False, False, True, False, False)
            AddEH(21, "m³", Einheit.EinheitTyp.Volumen, 1000, False, False, False, True, False)
            AddEH(4, "g", Einheit.EinheitTyp.Gewicht, 0.001, True, True, False, False, False)
            AddEH(2, "kg", Einheit.EinheitTyp.Gewicht, 1, True, True, True, False, False)
            AddEH(24, "dt", Einheit.EinheitTyp.Gewicht, 100, True, False, True, False, False)
            AddEH(22, "t", Einheit.EinheitTyp.Gewicht, 1000, False, False, False, True, False)
            AddEH(6, "EH", Einheit.EinheitTyp.EH, 1, True, True, False, False, False)
            AddEH(5, "Korn", Einheit.EinheitTyp.Korn, 1, True, False, False, False, False)
            AddEH(16, "T Korn", Einheit.EinheitTyp.Korn, 1000, True, False, False, False, False)
            AddEH(17, "Mio Korn", Einheit.EinheitTyp.Korn, 1000000, True, False, False, False, False)
            AddEH(18, "Pfl.", Einheit.EinheitTyp.Pflanzen, 1, True, False, False, False, False)
            AddEH(19, "T Pfl.", Einheit.EinheitTyp.Pflanzen, 1000, True, False, False, False, False)
            AddEH(28, "Stk.", Einheit.EinheitTyp.Anzahl, 1, False, False, False, False, False)
            AddEH(27, "T Stk.", Einheit.EinheitTyp.Anzahl, 1000, False, False, False, False, False)
            ' Kontrolleinheiten
            AddEH(29, "", Einheit.EinheitTyp.Kontrolle, 1, False, False, False, False, True)
            AddEH(31, "Stück", Einheit.EinheitTyp.Kontrolle, 1, False, False, False, False, True)
            AddEH(30, "%", Einheit.EinheitTyp.Kontrolle, 1, False, False, False, False, True)
            AddEH(32, "% Befall", Einheit.EinheitTyp.Kontrolle, 1, False, False, False, False, True)
            AddEH(33, "% Ausfall", Einheit.EinheitTyp.Kontrolle, 1, False, False, False, False, True)
            AddEH(34, "% Schädigung", Einheit.EinheitTyp.Kontrolle, 1, False, False, False, False, True)
            AddEH(35, "V", Einheit.EinheitTyp.Kontrolle, 1, False, False, False, False, True)
            ' KV uses factor 1000 against V, following the same thousand-multiple pattern as T
            ' Korn and T Stk.
            AddEH(36, "KV", Einheit.EinheitTyp.Kontrolle, 1000, False, False, False, False, True)
        End Sub
        Private Sub AddEH(id As Integer, name As String, Einheit As Einheit.EinheitTyp, Faktor As Double, saatgut As Boolean, ps As Boolean, md As Boolean, wd As Boolean, ko As Boolean)
            ' The map is keyed by the same id stored in the unit, which getEinheit(Integer) and
            ' the fixed Ernte id lists rely on.
            MapObject.Add(id, New Einheit(id, name, Einheit, Faktor, saatgut, ps, md, wd, ko))
        End Sub

        ''' <summary>
        ''' Builds a fresh list on every call by scanning all units in map order. A Bereich outside
        ''' the enum values matches no case and returns an empty list.
        ''' </summary>
        Default Public ReadOnly Property EinheitenListe(Bereich As EinheitBereich, Preise As Boolean) As List(Of Einheit)
            Get
                Dim Liste As New List(Of Einheit)
                For Each Einheit As Einheit In MapObject.Values
                    Select Case Bereich
                        Case EinheitBereich.MDuenger
                            If Einheit.MDEH Then
                                Liste.Add(Einheit)
                            End If
                        Case EinheitBereich.PSMittel
                            If Einheit.PSEH Then
                                Liste.Add(Einheit)
                            End If
                        Case EinheitBereich.Saatgut
                            If Einheit.SaatgutEH Then
                                Liste.Add(Einheit)
                            End If
                        Case EinheitBereich.WDuenger
                            If Einheit.WDEH Then
                                Liste.Add(Einheit)
                            End If
                        Case EinheitBereich.Ernte
                            ' Ids 2, 24 and 22 are kg, dt and t, so harvest offers the weight
                            ' units from kilogram upwards.
                            If Einheit.Id = 2 Or Einheit.Id = 22 Or Einheit.Id = 24 Then
                                Liste.Add(Einheit)
                            End If
                        Case EinheitBereich.ErnteGemuese
                            ' Adds the piece counts Stk. (28) and T Stk. (27) to the Ernte weight
                            ' units.
                            If Einheit.Id = 2 Or Einheit.Id = 22 Or Einheit.Id = 24 Or Einheit.Id = 28 Or Einheit.Id = 27 Then
                                Liste.Add(Einheit)
                            End If
                        Case EinheitBereich.Kontrolle
                            If Einheit.KoEH Then
                                Liste.Add(Einheit)
                            End If
                    End Select
                Next
                Return Liste
            End Get
        End Property



        Public Function getEinheit(EH As String) As Einheit

            ' Linear scan by exact name, where the first match in map order wins.
            For Each Einheit As Einheit In MapObject.Values
                If Einheit.Name = EH Then
                    Return Einheit
                End If
            Next
            ' Unknown names fall back to the '?' unit with id 0 rather than returning Nothing.
            Return getEinheit(0)
        End Function
        Public Function getEinheit(id As Integer) As Einheit

            ' Direct keyed access on MapObject, so the outcome for an unregistered id depends on
            ' MapObject's indexer.
            Dim Einheit As Einheit = MapObject(id)
            Return Einheit

        End Function
    End Class

End Namespace
