' Loads the task-data XML and drives the first reading stage. ReadNode sorts its elements into the
' TSK, PFD and DVC node lists and the lookup maps. The counts are then published, and each field
' node, then each device node, goes to its own reader on a worker thread, one at a time. The
' readers report through AddPFD and AddDVC, and task reading starts only once both completed
' counts match these totals.
Imports System.Windows.Threading
Imports Datenmodel
Imports ImExport.ISOXML.Lesen

Namespace ISOXML.Lesen
    Partial Public Class TaskDataAnalyse
        Inherits ViewModelMaster

        Public Property AllesAusgewertet As Boolean
        Public Property TSKEingelesen As Boolean

        Friend TSKErgebnis As New Dictionary(Of String, Boolean)
        Friend PFDErgebnis As New Dictionary(Of String, Boolean)
        Friend DVCErgebnis As New Dictionary(Of String, Boolean)

        Public Property TSKcount As Integer
        Public Property DVCcount As Integer
        Public Property PFDcount As Integer
        Public Property TaskListe As New Collections.ObjectModel.ObservableCollection(Of TSKinfo)
        ' Held as Object so the class loads where WPF is missing; made on first use.
        Private _TaskViewer As Object
        Public Property TaskViewer As System.Windows.Data.ListCollectionView
            Get
                ' Made on first read, so background reading, which never asks for the view, leaves
                ' _TaskViewer at Nothing.
                If _TaskViewer Is Nothing Then _TaskViewer = New System.Windows.Data.ListCollectionView(TaskListe)
                Return _TaskViewer
            End Get
            Set(value As System.Windows.Data.ListCollectionView)
                _TaskViewer = value
            End Set
        End Property
        ''' <summary>
        ''' The tasks in the order of the view; the list itself while no view was made (reading in
        ''' the background).
        ''' </summary>
        Private ReadOnly Property Tasks As IEnumerable
            Get
                ' Once the view exists its filter and sort order apply; before that the plain list
                ' is returned.
                Return If(_TaskViewer, TaskListe)
            End Get
        End Property
        Private ReadOnly DVCs As New List(Of Xml.XmlNode)
        Private ReadOnly PFDs As New List(Of Xml.XmlNode)
        Private ReadOnly TSKs As New List(Of Xml.XmlNode)

        Friend ReadOnly Schlaege As New Dictionary(Of String, PFDinfo)
        Friend ReadOnly Betriebe As New Dictionary(Of String, FRMinfo)
        Friend ReadOnly MArbeiter As New Dictionary(Of String, WKRinfo)
        Friend ReadOnly Maschinen As New Dictionary(Of String, DVCinfo)

        Friend ReadOnly PGPs As New Dictionary(Of String, ISOXML.Element.PGP)
        Friend ReadOnly PDTs As New Dictionary(Of String, ISOXML.Element.PDT)
        Friend ReadOnly VPNs As New Dictionary(Of String, ISOXML.Element.VPN)

        Public Async Sub TSKAuswerten()
            Try
                Dim XDoc As New Xml.XmlDocument
                XDoc.XmlResolver = Nothing
                XDoc.Load(TaskDataPfad)
                ' Hash of the whole XML text; DateiGebuchtHash compares it with stored booking
                ' records to spot task data already booked.
                TaskHash = XDoc.InnerXml.GetHashCode
                ReadNode(XDoc.DocumentElement)
                ' An AFE element seen by ReadNode sets HatLinkList; SkizzenEinlesen sets
                ' IgnoreLinkList.
                If HatLinkList AndAlso Not IgnoreLinkList Then
                    Dim LinkReader As New LinkListReader(Me)
                End If
                ' Totals are set before any reader starts, since PFDundDVCgelesen compares the
                ' completed counts against them.
                TSKcount = TSKs.Count
                OnPropertyChanged("TSKcount")
                OnPropertyChanged("ShowReadTSK")
                PFDcount = PFDs.Count
                OnPropertyChanged("PFDcount")
                OnPropertyChanged("ShowReadPFD")
                DVCcount = DVCs.Count
                OnPropertyChanged("DVCcount")
                TSKEingelesen = True
                OnPropertyChanged("TSKEingelesen")

                ' Each Await lets this Async Sub return to its caller at the first reader, so
                ' ShowAuslesen opens its dialog while reading goes on.
                For Each P In PFDs
                    Dim Reader As New PFDreader(Me)
                    AddHandler Reader.PFDeingelesen, AddressOf AddPFD
                    Await Task.Run(Function() Reader.StartRead(P))
                Next
                For Each D In DVCs
                    Dim Reader As New DVCreader(Me)
                    AddHandler Reader.DVCeingelesen, AddressOf AddDVC
                    Await Task.Run(Function() Reader.StartRead(D))
                Next
            Catch ex As Exception
                ' Any failure while loading or starting readers is shown as the full exception
                ' text.
                MsgBox(ex.ToString)
            End Try
        End Sub

    End Class
End Namespace
