' Holds a fixed table of copper-based plant protection products and copper active substances,
' filled in the constructor. Products are keyed by the UUID derived from their registration
' number. Active substances map a derived UUID to a factor.
Imports Datenmodel.Stuff

Public Class KupferGehalte
    Sub New()
        Add("Cuprozin progress", "006895-00", 250)
        Add("Funguran progress", "006896-00", 350)
        Add("Funguran-OH 50 WP", "00A085-00", 500)
        Add("HYCOB", "00A482-00", 500)
        Add("COPFORCE EXTRA", "008695-00", 300)
        Add("Arion SC", "028972-60", 272)
        Add("BADGE WG", "028956-00", 280)
        Add("COPRANTOL DUO", "028956-60", 280)
        Add("Grifon SC", "028972-00", 272)
        Add("COBOX", "00A121-00", 500)
        Add("Flowbrix", "008886-00", 380)

        ' Substance keys come from numeric values through the same UUID derivation; writing
        ' through the indexer overwrites any earlier entry.
        KupferWirkstoffe(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.PSWirkstoff, 347)) = 0.652741514
        KupferWirkstoffe(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.PSWirkstoff, 147)) = 0.591844728
        KupferWirkstoffe(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.PSWirkstoff, 940)) = 0.18
        KupferWirkstoffe(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.PSWirkstoff, 755)) = 0.3981

    End Sub
    Public Class PSKupfer
        Public Sub New(nummer As String, mittelname As String, kupfer As Double, mittelId As Guid)
            PSNummer = nummer
            Name = mittelname
            Reinkupfer = kupfer
            Id = mittelId
        End Sub

        Public Property PSNummer As String
        Public Property Name As String
        Public Property Id As Guid
        Public Property Reinkupfer As Double
    End Class
    ''' <summary>
    ''' The key is derived from the registration number, so two products with the same number keep
    ''' only the last one added.
    ''' </summary>
    Private Sub Add(name As String, psnummer As String, kupfer As Double)
        Dim id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Pflanzenschutzmittel, psnummer)
        KupferMittel(CType(id, Guid)) = New PSKupfer(psnummer, name, kupfer, CType(id, Guid))

    End Sub
    ''' <summary>
    ''' Initialised before the constructor body runs, so the Add calls there always find an existing
    ''' dictionary.
    ''' </summary>
    Public Property KupferMittel As New Dictionary(Of Guid, PSKupfer)
    Public Property KupferWirkstoffe As New Dictionary(Of Guid, Double)
End Class
