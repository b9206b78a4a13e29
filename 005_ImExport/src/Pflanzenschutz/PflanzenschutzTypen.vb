Namespace Pflanzenschutz
    ''' <summary>Which products of the central register the import lists: current ones or the archive
    ''' (products with an end status).</summary>
    Public Enum PSMSuchModi
        Aktuell
        Archiv
    End Enum

    ''' <summary>The kind of a product created by ZusatzstoffAnlegen, as its effect-area value
    ''' (Stammdaten.PSWirkbereiche) stored in PsMittel.WirkbereichsWert.</summary>
    Public Enum MittelArt
        Staerkungsmittel = 1024
        PsMittelZusatz = 4096
        Pflanzenhilfsmittel = 16384
    End Enum
End Namespace

Namespace WelvaVia
    ''' <summary>The cooperative list's kinds of product that are not whole PS lists: additives
    ''' (group "ZU") and other products (plant strengtheners).</summary>
    Public Enum StoffKategorie
        Zusätze = Pflanzenschutz.MittelArt.PsMittelZusatz
        Mittel = Pflanzenschutz.MittelArt.Staerkungsmittel
    End Enum

    ''' <summary>A booking the Poseidon export cannot write completely, with the reason.</summary>
    Public Class PoseidonFehler
        Public Property Sammelbuchung As Datenmodel.Buchen.Sammelbuchung
        Public Property FehlerText As String
    End Class
End Namespace
