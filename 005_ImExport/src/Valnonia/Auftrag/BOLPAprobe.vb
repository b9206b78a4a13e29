Namespace Valnonia.Auftrag
    ''' <summary>
    ''' A sample order for the lab, serialised to JSON by BOLAPerstellen: farm, field, sampling
    ''' period and the kinds of sample (soil with Nmin and analysis, or residue).
    ''' </summary>
    Public Class BOLPAprobe
        ''' <summary>
        ''' Farm part of the order: order number, name, customer number, GGN, place and invoice
        ''' recipient. All of them are held as text, so leading zeros and letters in numbers survive
        ''' unchanged.
        ''' </summary>
        Public Property Betrieb As Betrieb
        ''' <summary>
        ''' Inside Valnonia.Auftrag the bare name Schlag resolves to the class of this namespace
        ''' below. That class holds the field, the planting and the location of the sample.
        ''' </summary>
        Public Property Schlag As Schlag
        ''' <summary>
        ''' The sampling window and the result date are strings, not Date. The format is whatever
        ''' the code filling the order writes into them.
        ''' </summary>
        Public Property Probezeitraum As Probezeitraum
        ''' <summary>
        ''' One object carries both kinds of sample. A kind that is not ordered can stay Nothing,
        ''' since neither property is required by this class.
        ''' </summary>
        Public Property Probenarten As Probenart
    End Class

    ''' <summary>
    ''' BOLPAprobe.Betrieb relies on this class, because inside this namespace the name Betrieb
    ''' binds here first.
    ''' </summary>
    Public Class Betrieb
        Public Property AuftragsNr As String
        Public Property Name As String
        Public Property KundenNr As String
        Public Property GGN As String
        Public Property Ort As String
        Public Property Rechnungsempfaenger As String
    End Class

    ''' <summary>
    ''' Field and planting sizes are Double and QSNr is an Integer. Plan and planting numbers, and
    ''' the two open-air fields FreilandFolie and Freiland, are text.
    ''' </summary>
    Public Class Schlag
        Public Property Schlagbezeichnung As String
        Public Property Schlaggroesse As Double
        Public Property PlanNr As String
        Public Property Satzgroesse As Double
        Public Property FreilandFolie As String
        Public Property QSNr As Integer
        Public Property SatzNr As String
        Public Property Freiland As String
        Public Property KoordinatenEinzelpunkt As KoordinatenEinzelpunkt
        ''' <summary>
        ''' The area type comes from the Ergebnis namespace, so an order and a lab result share one
        ''' polygon type.
        ''' </summary>
        Public Property KoordinatenFlaeche As Ergebnis.KoordinatenFlaeche
        Public Property LeitungenProbebereich As String
    End Class

    ''' <summary>
    ''' A single sampling point as two Double values: north first, then east.
    ''' </summary>
    Public Class KoordinatenEinzelpunkt
        Public Property Nord As Double
        Public Property Ost As Double
    End Class

    Public Class Probezeitraum
        Public Property ProbenahmeVom As String
        Public Property ProbenahmeBis As String
        Public Property ErgebnisAm As String
        Public Property BemerkungfuerProbenehmer As String
    End Class

    Public Class Probenart
        Public Property Boden As Boden
        Public Property Rueckstand As Rueckstand
    End Class

    Public Class Boden
        Public Property Probenahme As String
        Public Property Probenahmetiefe As String
        Public Property Stickstoff As Stickstoff
        Public Property Bodenanalyse As Bodenanalyse
    End Class

    Public Class KulturNmin
        Public Property Kultur As String
        Public Property Unterkultur As String
        Public Property PflanzSaatDatum As String
        Public Property Vorkultureingearbeitetam As String
        Public Property ErnteresteAbgefahren As Boolean
        Public Property Variante As String
        Public Property Status As String
        Public Property Bodenhumusgehalt As Boolean
        Public Property DuengeEmpfehlung As String
    End Class

    ''' <summary>
    ''' Both arrays default to Nothing, not to empty arrays. A list of fertilisings must be assigned
    ''' before anything reads its Length.
    ''' </summary>
    Public Class Duengemittel
        Public Property Mineralisch As Mineralisch()
        Public Property Organisch As Organisch()
    End Class

    ''' <summary>
    ''' Holds the same values as VmMinDung, except that the date is text and NWert is named Wert.
    ''' </summary>
    Public Class Mineralisch
        Public Property Datum As String
        Public Property Name As String
        Public Property NGehalt As Double
        Public Property Wert As Double
    End Class

    ''' <summary>
    ''' Holds the same values as VmOrgDung, except that the date is text and NWert is named Wert.
    ''' </summary>
    Public Class Organisch
        Public Property Datum As String
        Public Property Art As String
        Public Property Einheit As String
        Public Property Menge As Double
        Public Property Wert As Double
    End Class

    ''' <summary>
    ''' Deductions are grouped into catch crop and previous crop. Every flag below is a Boolean that
    ''' stays False unless it is set.
    ''' </summary>
    Public Class Abschlaege
        Public Property Zwischenfrucht As Zwischenfrucht
        Public Property Vorfrucht As Vorfrucht
    End Class

    Public Class Zwischenfrucht
        Public Property Leguminoseab As Boolean
        Public Property LeguminoseFruehjahr As Boolean
        Public Property LeguminoseHerbst As Boolean
        Public Property Futterleguminosen As Boolean
        Public Property Nichtleguminoseab As Boolean
        Public Property NichtleguminoseFruehjahr As Boolean
        Public Property NichtleguminoseHerbst As Boolean
        Public Property ZwischenfruechteNutzung As Boolean
    End Class

    Public Class Vorfrucht
        Public Property Getreide As Boolean
        Public Property Raps As Boolean
        Public Property Kartoffel As Boolean
        Public Property Silomais As Boolean
        Public Property Koernermais As Boolean
        Public Property Zuckerrueben As Boolean
        Public Property Klee As Boolean
        Public Property Kleegras As Boolean
        Public Property Luzerne As Boolean
        Public Property Feldgras As Boolean
        Public Property Koernerleguminosen As Boolean
        Public Property Bracheohne As Boolean
        Public Property Brachemit As Boolean
        Public Property Dauerbrache As Boolean
        Public Property Gemuese As Boolean
        Public Property Kohlgemuese As Boolean
        Public Property Gruenland As Boolean
    End Class

    ''' <summary>
    ''' Bodenanalyse.Sonstige is an object of flags. Spurennaehrstoffe.Sonstige further down is free
    ''' text with the same name.
    ''' </summary>
    Public Class Bodenanalyse
        Public Property KulturPK As KulturPK()
        Public Property Grundnaehrstoffe As Grundnaehrstoffe
        Public Property Sonstige As Sonstige
        Public Property Spurennaehrstoffe As Spurennaehrstoffe
    End Class

    Public Class KulturPK
        Public Property ErnteresteStrohabfuhr As Boolean
        Public Property Unterkultur As String
    End Class

    Public Class Grundnaehrstoffe
        Public Property phWertPKMg As Boolean
    End Class

    Public Class Sonstige
        Public Property Humus As Boolean
        Public Property Smin As Boolean
        Public Property SGesamt As Boolean
        Public Property NGesamt As Boolean
        Public Property FreierKalkhalbquantitativ As Boolean
        Public Property FreierKalkScheibler As Boolean
        Public Property Salzgehalt As Boolean
        Public Property CNVerhaeltnis As Boolean
    End Class

    Public Class Spurennaehrstoffe
        Public Property Bor As Boolean
        Public Property CalciumPflanzenverfuegbar As Boolean
        Public Property Eisen As Boolean
        Public Property Kupfer As Boolean
        Public Property Mangan As Boolean
        Public Property Molybdaen As Boolean
        Public Property Natrium As Boolean
        Public Property Selen As Boolean
        Public Property Zink As Boolean
        ''' <summary>
        ''' Free text for trace elements that have no flag of their own.
        ''' </summary>
        Public Property Sonstige As String
    End Class

    ''' <summary>
    ''' Three independent flags; more than one can be True at the same time.
    ''' </summary>
    Public Class Datenbank
        Public Property Chainfood As Boolean
        Public Property HDE As Boolean
        Public Property QS As Boolean
    End Class

    Public Class QS
        Public Property QSProbenart As String
    End Class

    ''' <summary>
    ''' The property Sondermethoden holds a single Sondermethode object, not a list, even though its
    ''' name is plural.
    ''' </summary>
    Public Class Untersuchungsspektrum
        Public Property Multimethode As Multimethode
        Public Property Sondermethoden As Sondermethode
    End Class

    Public Class Multimethode
        Public Property QSSpektrum As Boolean
    End Class

    Public Class Sondermethode
        Public Property Blei As Boolean
        Public Property Brix As Boolean
        Public Property Bromid As Boolean
        Public Property Cadmium As Boolean
        Public Property ChloarPerchlorat As Boolean
        Public Property Chlormequat As Boolean
        Public Property Dithiocarbamate As Boolean
        Public Property Ethepon As Boolean
        Public Property Glyphosat As Boolean
        Public Property Kupfer As Boolean
        Public Property Maleinsaeurehydrazid As Boolean
        Public Property Nitrat As Boolean
        Public Property Phosphonsaeure As Boolean
        ''' <summary>
        ''' Free text beside the method flags, for methods that have no Boolean of their own.
        ''' </summary>
        Public Property Sonstiges As String
    End Class
End Namespace
