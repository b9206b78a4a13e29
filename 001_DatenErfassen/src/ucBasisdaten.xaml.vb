''' <summary>
''' Header of the booking dialog (date, duration, employee, machines, device, EC stage), bound to
''' VMBuchen; its validated bindings feed VMBuchen.DatenOK.
''' </summary>
Public Class ucBasisdaten

End Class
