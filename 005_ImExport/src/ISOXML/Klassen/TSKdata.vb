Imports ImExport.ISOXML.Element

Namespace ISOXML.Klassen
''' <summary>
''' Every field type reached from here must be serializable for formatter-based serialization.
''' </summary>
<Serializable()>
Public Class TSKdata
    ''' <summary>
    ''' ID aus ISO-XML
    ''' </summary>
    ''' <returns></returns>
    Public Property Id As String

    ''' <summary>
    ''' This starts as Nothing, unlike the Devices list, which starts empty.
    ''' </summary>
    Public Property DeviceListe As List(Of [DVC])
    ''' <summary>
    ''' Task-Name aus ISO-XML
    ''' </summary>
    ''' <returns></returns>
    Public Property Name As String
    ''' <summary>
    ''' Task-Key aus AutoFarm
    ''' </summary>
    ''' <returns></returns>
    Public Property [TSKKey] As String
    ''' <summary>
    ''' Liste der zugeordneten Devices (angewand und nutzungsdauer)
    ''' </summary>
    ''' <returns></returns>
    Public Property [Devices] As New List(Of String)

    Public Property DeviceKlarname As String

    Public Property [Schläge] As New List(Of Integer)

    Public Property SchlagKey As String
    Public Property SchlagName As String
    Public Property SchlagFläche As Double

    ''' <summary>
    ''' This is Nothing until it is assigned.
    ''' </summary>
    Public Property BuchungsWerte As Buchungsresultat
    ''' <summary>
    ''' TLG von AutoFarm (ISOXML)
    ''' </summary>
    ''' <returns></returns>
    Public Property TLG As New List(Of TLGdata)

    Public Property Status As Byte

    Public Property TimeValues As New List(Of TimeValue)

    ' Aggregierte Zeitsummen (dürfen nicht serialisiert werden)
    <NonSerialized>
    Private _ZSummen As New List(Of ZeitSumme)
    Public ReadOnly Property Zeitsummen As List(Of ZeitSumme)
        Get
            Return _ZSummen
        End Get
    End Property
End Class
End Namespace
