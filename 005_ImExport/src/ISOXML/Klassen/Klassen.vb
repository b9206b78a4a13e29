Namespace ISOXML.Klassen
    Public Class ZeitSumme
        Public Property Status
        Public Property Dauer As Long
        Public Property DauerTXT As String
            Get
                ' Dauer counts minutes; integer division gives the whole hours and Mod the rest,
                ' e.g. 125 becomes "2:05".
                Dim stunden As Long = Dauer \ 60
                Dim minuten As Long = Dauer Mod 60

                Return $"{stunden}:{minuten:00}"
            End Get
            Set(value As String)

            End Set
        End Property
    End Class
End Namespace

Namespace ISOXML

    Namespace Klassen

        ''' <summary>
        ''' Keeps the fields of a machine's network name as separate integers; nothing here
        ''' combines or checks them.
        ''' </summary>
        Public Class WorkingsetMasterName

            Public Property SelfConfigurable As Integer
            Public Property IndustryGroup As Integer 'mÜssen laut Norm auf 2 gesetzt werden !!!
            Public Property DeviceClass As Integer 'ges. Vorhaben f. ISOXML
            Public Property DeviveClassInstance As Integer 'gerätebezogen nicht nutzen, sondern auf 0 setzen !!!!!
            Public Property ManufacturerCode As Integer 'bitte hier ebenfalls ges. Vorgeschrieben Code usw.
            Public Property Funktion As Integer 'bitte auf 0 setzen, der Wert ist dem Typen vorbehalten
            Public Property FunktionInstance As Integer 'auf 0 setzen, Fendt-spez.
            Public Property EcuInstance As Integer 'auf 0 setzen, Fendt-spez.
            Public Property SerialNo As Integer 'Seriennummer 0 !!!!,da immer genutzt werden kann, Sofware-Masterfile NIE vom Typ abhängig machen, sondern 0 bei Transaktion !!!!!!

        End Class


    End Namespace

End Namespace
