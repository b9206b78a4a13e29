' Nullable nutrient totals of a fertilizer, with a GridLength sizing the organic-content area.
Imports System.Windows

Public Interface IDungInhalt

        Property ShowOrganisch As GridLength
        Property Ngesamt As Double?
        Property Nwirksam As Double?
        Property Pgesamt As Double?
        Property Kgesamt As Double?
        Property Mggesamt As Double?

    End Interface
