' Where a booking comes from. SmartSpray is 13, and ISO11783 and IsoXmlLesen share ISOXML's value
' of 12.
Namespace Buchen
Public Enum Buchungsherkuenfte
    Loakale = 0
    App = 1
    Webserver = 2
    Autodokumentation = 11
    ISOXML = 12
    SmartSpray
    ISO11783 = ISOXML
    IsoXmlLesen = ISOXML
End Enum
End Namespace
