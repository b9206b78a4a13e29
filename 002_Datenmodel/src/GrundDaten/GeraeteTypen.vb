' Device kinds 0 to 6. The last five members are aliases; for example, Cloud equals AgriRouter
' (2).
Namespace GrundDaten
Public Enum GeraeteTypen
    Keine
    USBstick
    AgriRouter
    Trackingbox
    AppTracking
    TeltonikaBox
    MoPad
    Nichts = Keine
    USB = USBstick
    Cloud = AgriRouter
    AndroidPhone = AppTracking
    LiviningLogic = MoPad
End Enum
End Namespace
