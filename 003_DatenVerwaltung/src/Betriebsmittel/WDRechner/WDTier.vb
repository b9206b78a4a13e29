' Plain data holder for one animal entry with no logic of its own: text keys (Code, Name, Gruppe),
' Double TS, Menge and nutrient values, five Haltung flags, and Int16 loss and Nwirk values.
Namespace Betriebsmittel.WDRechner

    Public Class WDTier
        Public Property Code As String
        Public Property Name As String
        Public Property Gruppe As String
        ''' <summary>
        ''' TS and Menge values are split by manure form and by wenig, mittel and viel level;
        ''' Flüssig quantities exist only for wenig and mittel.
        ''' </summary>
        Public Property TSGülle As Double
        Public Property TSJauch As Double
        Public Property TS_Festmist_wenig As Double
        Public Property TS_Festmist_mittel As Double
        Public Property TS_Festmist_viel As Double
        Public Property MengeGülle As Double
        Public Property Menge_Fest_wenig As Double
        Public Property Menge_Fest_mittel As Double
        Public Property Menge_Fest_viel As Double
        Public Property Menge_Flüssig_wenig As Double
        Public Property Menge_Flüssig_mittel As Double
        Public Property N As Double
        Public Property P As Double
        Public Property K As Double
        Public Property Mg As Double
        Public Property S As Double

        ''' <summary>
        ''' Five independent flags; nothing here keeps them exclusive or consistent with which
        ''' quantity fields are filled.
        ''' </summary>
        Public Property Haltung_Gülle As Boolean
        Public Property Haltung_Trockenkot As Boolean
        Public Property Haltung_Wenig As Boolean
        Public Property Haltung_Mittel As Boolean
        Public Property Haltung_Viel As Boolean

        ''' <summary>
        ''' Per-level N, P and K exist only for wenig and mittel, with no viel or Mg and S
        ''' counterpart.
        ''' </summary>
        Public Property N_wenig As Double
        Public Property P_wenig As Double
        Public Property K_wenig As Double
        Public Property N_mittel As Double
        Public Property P_mittel As Double
        Public Property K_mittel As Double

        ''' <summary>
        ''' Loss and Nwirk values are Int16, so they hold whole numbers only, unlike the Double
        ''' fields above.
        ''' </summary>
        Public Property GülleLagerVerlust As Int16
        Public Property GülleAusVerlust As Int16
        Public Property MistLagerVerlust As Int16
        Public Property MistAusVerlust As Int16

        Public Property NwirkGülleAcker As Int16
        Public Property NwirkGülleGrün As Int16
        Public Property NwirkFestAcker As Int16
        Public Property NwirkFestGrün As Int16

    End Class
End Namespace
