''' <summary>
''' Holds one configuration and licence record: licence holder and status, feature switches, channel
''' and seat counts, data storage targets, database server access values and the data of the
''' logged-in user. The class only stores values and has no methods of its own. Some properties
''' start with set defaults: the initialised strings are empty rather than Nothing, LizenzStatus and
''' DatenBankStandort are Unbekannt, the four data paths are AccessLokal and ArbeitsPlaetze is 1.
''' Key, UserUUID and Rechte have no initialiser and start as Nothing.
''' </summary>
Public Class ProFluraConfiguration

    Inherits SharedTypeMaster
    Property KonfigID As Integer

    Property Datum As Date

    Property Betrieb As Integer

    Property Lizenznehmer As String = ""

    Property LizenzStatus As LizenzStati = LizenzStati.Unbekannt

    Property Key As String

    Property OGS As Boolean

    Property Mutibetrieb As Boolean

    ''' <summary>
    ''' BetriebeMultibetrieb, like the other Short counts without an initialiser, starts at 0.
    ''' </summary>
    Property BetriebeMultibetrieb As Short

    Property WDüVO As Boolean

    Property HatWeb As Boolean

    Property AppKanäle As Short

    Property AutoDokKanäle As Short
    Property FlottenKanäle As Short

    Property Schulversion As Boolean

    Property Demoversion As Boolean

    Property Gekündigt As Boolean

    ''' <summary>
    ''' Nullable, so Nothing means no expiry date is stored, unlike Datum, which as a plain Date
    ''' always holds a value.
    ''' </summary>
    Property Ablaufdatum As Date?

    Property Mandant As Boolean

    Property AnzahlMandanten As Short
    Property UmzugBis As Date?
    Property BGPower As Boolean

    Property AutoDoku As Boolean

    ''' <summary>
    ''' Bekommt ein Lizenz für AgriRouter
    ''' </summary>
    ''' <value>True oder False</value>
    Property AgriRouter As Boolean
    Property SatzAlle As Boolean

    Property ADKästle As Short

    Property Gesperrt As Boolean
    Property FarmBlick As Boolean

    Property SmartSpray As Boolean

    Property AlleDatenServer As Boolean

    Property DatenAppBestand As DatenPfade = DatenPfade.AccessLokal

    Property DatenAppNeu As DatenPfade = DatenPfade.AccessLokal

    Property DatenRestBestand As DatenPfade = DatenPfade.AccessLokal

    Property DatenRestNeu As DatenPfade = DatenPfade.AccessLokal

    ''' <summary>
    ''' Starts at 1 rather than 0 on a new instance.
    ''' </summary>
    Property ArbeitsPlaetze As Integer = 1

    Property IstWelvavia As Boolean

    Property UseLogin As Boolean

    Property DatenBankStandort As DatenBankStandorte = DatenBankStandorte.Unbekannt

    Property DBServerPWD As String = ""

    Property DBServerUser As String = ""

    Property DBServerPfad As String = ""

    Property Token As String = ""

    Property UserUUID As String 'uuid des client_credentials Users
    Property UserFreieMitarbeiterwahl As Boolean
    Property UserName As String = ""
    Property UserHasTracking As Boolean
    Property UserHasFlotte As Boolean
    Property UserHasApp As Boolean
    Property ZentraleDatenablage As Boolean
    Property Rechte As String
    Property LogedID As Integer



End Class
