' Lists document files for viewing, either for the current company or for one field and record.
' The constructor wraps each communication log that has an existing file in a Dokument and
' installs DokFilter on DokumentView. The Schlag and Satz setters change the filter's fields and
' reapply it. MapObjectChanged events from the model keep DokumentListe current. Choosing
' AktuellesDokument points the attached control's web view at the file under DungePfad. Dokument
' builds a file icon image through the parent's extension-keyed icon cache.
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Reflection.Emit
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports Datenmodel
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Saetze

Public Class VmDokumente
    Inherits ViewModelMaster

    ''' <summary>
    ''' GesamtListe True shows every document of the current company. False switches to field mode,
    ''' where Schlag and Satz narrow the list later.
    ''' </summary>
    Public Sub New(GesamtListe As Boolean)
        If DModell.LogErweitert Then DModell.OnPrint("VmDokumente -> New -> Beginn")

        SchlagSpezifisch = Not GesamtListe

        If GesamtListe Then
            ' Filter checks Betrieb first, so once it is set, Schlag and Satz no longer matter.
            DokFilter.Betrieb = DModell.AktuellerBetrieb
        End If

        If DModell.LogErweitert Then DModell.OnPrint("VmDokumente -> New -> Add")

        ' Only communication logs with a non-blank file that exists under DungePfad are loaded
        ' here; fertiliser requirements are not added. An exception for one document is logged
        ' and only that document is skipped.
        For Each Itm In DModell.Grunddaten.KommunikationsLog.LogListe.Values
            Try
                If Not String.IsNullOrWhiteSpace(Itm.Datei) Then
                    If System.IO.File.Exists(System.IO.Path.Combine(DungePfad, Itm.Datei)) Then
                        DokumentListe.Add(New Dokument(Me, Itm))
                    End If
                End If
            Catch ex As Exception
                DModell.OnPrint("VmDokumente -> New -> Error: ")
                DModell.OnPrint(ex.ToString)
            End Try
        Next

        If DModell.LogErweitert Then DModell.OnPrint("VmDokumente -> New -> Filtere")

        FiltereDoks()

        If DModell.LogErweitert Then DModell.OnPrint("VmDokumente -> New -> Komplett")

    End Sub
    ''' <summary>
    ''' In field mode the second column collapses to zero width; otherwise it takes a 0.6 star
    ''' share.
    ''' </summary>
    Public ReadOnly Property Spalte2Width As GridLength
        Get
            If SchlagSpezifisch Then
                Return New GridLength(0)
            Else
                Return New GridLength(0.6, GridUnitType.Star)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same switch for the first row: hidden in field mode, 25 units high otherwise.
    ''' </summary>
    Public ReadOnly Property Zeile1Hight As GridLength
        Get
            If SchlagSpezifisch Then
                Return New GridLength(0)
            Else
                Return New GridLength(25)
            End If
        End Get
    End Property

    Public Property Schlag As Datenmodel.GrundDaten.Schlaege.Schlag
#Disable Warning IDE1006 ' Benennungsstile: Fehler
        Get
            Return _Schlag
        End Get
        Set(value As Datenmodel.GrundDaten.Schlaege.Schlag)
            _Schlag = value
            ' A new field clears the record filter, so a Satz left over from the previous field
            ' cannot hide documents. Satz must therefore be set after Schlag.
            DokFilter.Satz = Nothing
            DokFilter.Schlag = _Schlag
            FiltereDoks()
        End Set
#Enable Warning IDE1006 ' Benennungsstile: Fehler
    End Property

    Public Property Satz As Datenmodel.GrundDaten.Saetze.Satz
#Disable Warning IDE1006 ' Benennungsstile: Fehler
        Get
            Return _Satz
        End Get
        Set(value As Datenmodel.GrundDaten.Saetze.Satz)
            _Satz = value
            DokFilter.Satz = _Satz
            FiltereDoks()
        End Set
#Enable Warning IDE1006 ' Benennungsstile: Fehler
    End Property
    Private _Schlag As Datenmodel.GrundDaten.Schlaege.Schlag
    Private _Satz As Datenmodel.GrundDaten.Saetze.Satz

    Public Property DokumentListe As New ObservableCollection(Of Dokument)

    ''' <summary>
    ''' Bound to the model's collections at construction; their MapObjectChanged events drive the
    ''' two handlers further down.
    ''' </summary>
    Private WithEvents KomLog As KommunikationsLogs = DModell.Grunddaten.KommunikationsLog
    Private WithEvents DuBedarf As Datenmodel.GrundDaten.DungBedarfswerte = DModell.Grunddaten.DuengeBedarfsWerte

    Private SchlagSpezifisch As Boolean
    Public Property UControl As ucDokumente

    ''' <summary>
    ''' Wraps DokumentListe, so adds and removes appear in the view, subject to the current filter.
    ''' </summary>
    Public Property DokumentView As New System.Windows.Data.ListCollectionView(DokumentListe)

    Public Property AktuellesDokument As Dokument
#Disable Warning IDE1006 ' Benennungsstile: Fehler
        Get
            Return _AktuellesDokument
        End Get
        Set(value As Dokument)
            _AktuellesDokument = value
            ' Without an attached control the selection is only stored. Nothing loads about:blank,
            ' which empties the viewer.
            If UControl IsNot Nothing Then
                If _AktuellesDokument IsNot Nothing Then
                    UControl.webPDFView.Source = New Uri(System.IO.Path.Combine(DungePfad, value.Datei))
                Else
                    UControl.webPDFView.Source = New Uri("about:blank")
                End If
            End If
        End Set
#Enable Warning IDE1006 ' Benennungsstile: Fehler
    End Property
    Private _AktuellesDokument As Dokument

    Public Sub OnDoppelKlick()

        If AktuellesDokument IsNot Nothing Then
            Try
                ' Opening the file in its associated program only happens in field mode. Any
                ' failure to start it shows the file-not-found message.
                If SchlagSpezifisch Then
                    Process.Start(System.IO.Path.Combine(DungePfad, AktuellesDokument.Datei))
                End If

            Catch ex As Exception
                MsgBox("Fehler:" & vbCrLf & vbCrLf & "Datei nicht gefuden.", MsgBoxStyle.Critical, "ProFlura")
            End Try
        End If
    End Sub

    Private DokFilter As New DokumentFilter
    Private Sub FiltereDoks()

        ' Assigning the Filter property makes the view run it again over all items. That is how
        ' changed DokFilter fields take effect, even though the delegate always targets the same
        ' instance.
        DokumentView.Filter = AddressOf DokFilter.Filter

    End Sub

    Private Function DungePfad() As String
        ' The folder the fertiliser-need calculation writes its PDFs to; with IstMandantenVersion
        ' one level deeper, per company.
        Return Stuff.Stuff.DungePfad(DModell.IstMandantenVersion, DModell.BetriebsId)
    End Function

    Dim IconMap As New Dictionary(Of String, System.Drawing.Icon)

    ''' <summary>
    ''' Icons are cached per extension: the first file seen with ".pdf" supplies the icon for every
    ''' later ".pdf". Keys are case-sensitive, so ".PDF" gets its own entry.
    ''' </summary>
    Public Function GetIcon(Pfad As String) As System.Drawing.Icon

        Dim Endung As String = System.IO.Path.GetExtension(Pfad)

        If Not IconMap.ContainsKey(Endung) Then
            IconMap(Endung) = System.Drawing.Icon.ExtractAssociatedIcon(Pfad)
        End If

        Return IconMap(Endung)
    End Function

    ''' <summary>
    ''' A changed log entry is removed and rebuilt from the model's current element. An edit
    ''' therefore replaces the document, and an entry that GetElement no longer returns simply
    ''' disappears. Unlike the constructor, only a non-blank Datei is required here, so a missing
    ''' file leaves DSymbol unset.
    ''' </summary>
    Private Sub KomLog_MapObjectChanged(ID As Guid) Handles KomLog.MapObjectChanged

        Dim Dok As Dokument = DokumentListe.FirstOrDefault(Function(D) D.Daten.Id = ID)

        If Dok IsNot Nothing Then
            DokumentListe.Remove(Dok)
        End If

        Dim L As KommunikationsLogs.KommunikationsLog = DModell.Grunddaten.KommunikationsLog.GetElement(ID)

        If L IsNot Nothing Then
            If Not String.IsNullOrWhiteSpace(L.Datei) Then
                DokumentListe.Add(New Dokument(Me, L))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fertiliser-need changes only remove the matching document; nothing is added back here.
    ''' </summary>
    Private Sub DuBedarf_MapObjectChanged(ID As Guid) Handles DuBedarf.MapObjectChanged

        Dim Dok As Dokument = DokumentListe.FirstOrDefault(Function(D) D.Daten.Id = ID)

        If Dok IsNot Nothing Then
            DokumentListe.Remove(Dok)
        End If

    End Sub

    ''' <summary>
    ''' Wraps one data element. Datei comes from a log's Datei or a DuengeBedarf's PdfN; any other
    ''' element type leaves Datei Nothing.
    ''' </summary>
    Public Class Dokument
        Public Property Daten As DatenElemetMaster
        Private Parent As VmDokumente
        Public Sub New(P As VmDokumente, data As DatenElemetMaster)
            Parent = P
            Daten = data

            Dim Dok As KommunikationsLogs.KommunikationsLog = TryCast(Daten, KommunikationsLogs.KommunikationsLog)

            If Dok IsNot Nothing Then
                Datei = Dok.Datei
            Else
                Dim Dub As DungBedarfswerte.DuengeBedarf = TryCast(Daten, DungBedarfswerte.DuengeBedarf)
                If Dub IsNot Nothing Then
                    Datei = Dub.PdfN
                End If
            End If

            ' The icon is only built when the file exists. It is drawn as PNG into memory, and
            ' Position is reset to 0 so BitmapImage reads the stream from its start.
            If System.IO.File.Exists(System.IO.Path.Combine(Parent.DungePfad, Datei)) Then
                Dim s As New MemoryStream
                Parent.GetIcon(System.IO.Path.Combine(Parent.DungePfad, Datei)).ToBitmap.Save(s, System.Drawing.Imaging.ImageFormat.Png)
                s.Position = 0

                Me.DSymbol = New BitmapImage()
                Me.DSymbol.BeginInit()
                Me.DSymbol.StreamSource = s
                Me.DSymbol.EndInit()

            End If

        End Sub

        Public Property Datei As String
#Disable Warning IDE1006 ' Benennungsstile: Fehler
            Get
                Return _Datei
            End Get
#Disable Warning IDE0079 ' Unnötige Unterdrückung entfernen
            Set(value As String)
#Enable Warning IDE0079 ' Unnötige Unterdrückung entfernen
                _Datei = value
            End Set
#Enable Warning IDE1006 ' Benennungsstile: Fehler
        End Property
        Private _Datei As String

        Public ReadOnly Property Name As String
#Disable Warning IDE1006 ' Benennungsstile: Fehler
            Get
                ' Name is the text before the first dot: "plan.2.pdf" gives "plan".
                Dim s() As String = Me.Datei.Split(".")
                Return s(0)
            End Get
#Enable Warning IDE1006 ' Benennungsstile: Fehler
        End Property

        Public Property DSymbol As BitmapImage
#Disable Warning IDE1006 ' Benennungsstile: Fehler
            Get
                Return _DSymbol
            End Get
#Disable Warning IDE0079 ' Unnötige Unterdrückung entfernen
            Set(value As BitmapImage)
#Enable Warning IDE0079 ' Unnötige Unterdrückung entfernen
                _DSymbol = value
            End Set
#Enable Warning IDE1006 ' Benennungsstile: Fehler
        End Property
        Private _DSymbol As BitmapImage
    End Class

    ''' <summary>
    ''' Holds the filter fields and the filter function DokumentView calls for each item. Betrieb
    ''' selects the company mode; Schlag and Satz are used only while Betrieb is Nothing.
    ''' </summary>
    Private Class DokumentFilter
        Public Betrieb As Datenmodel.GrundDaten.Betriebe.Betrieb
        Public Schlag As Datenmodel.GrundDaten.Schlaege.Schlag
        Public Satz As Datenmodel.GrundDaten.Saetze.Satz

        Public Function Filter(item As Object) As Boolean
            Dim D As Dokument = TryCast(item, Dokument)

            If D IsNot Nothing Then
                Dim KLog As KommunikationsLogs.KommunikationsLog = TryCast(D.Daten, KommunikationsLogs.KommunikationsLog)

                ' Company mode: a log tied to a field matches through that field's company,
                ' otherwise through its own Betrieb.
                If Betrieb IsNot Nothing Then
                    If KLog IsNot Nothing Then
                        If KLog.Schlag IsNot Nothing Then
                            Return KLog.Schlag.Betrieb Is Betrieb
                        Else
                            Return KLog.Betrieb Is Betrieb
                        End If
                    Else
                        Dim DBf As DungBedarfswerte.DuengeBedarf = TryCast(D.Daten, DungBedarfswerte.DuengeBedarf)
                        If DBf IsNot Nothing Then
                            Return DBf.Schlag.Betrieb Is Betrieb
                        End If
                    End If
                Else

                    ' Field mode compares by reference. With Satz S1 set and Schlag A chosen, a
                    ' log for A with Satz S1 or no Satz passes, and a log for A with Satz S2
                    ' fails.
                    If KLog IsNot Nothing Then
                        If Satz Is Nothing Then
                            Return (KLog.Schlag Is Schlag)
                        Else
                            Return ((KLog.Schlag Is Schlag) AndAlso ((KLog.Satz Is Satz) OrElse (KLog.Satz Is Nothing)))
                        End If
                    Else
                        Dim DBf As DungBedarfswerte.DuengeBedarf = TryCast(D.Daten, DungBedarfswerte.DuengeBedarf)
                        If DBf IsNot Nothing Then

                            If Satz Is Nothing Then
                                Return (DBf.Schlag Is Schlag)
                            Else
                                Return ((DBf.Schlag Is Schlag) AndAlso ((DBf.Satz Is Satz) OrElse (DBf.Satz Is Nothing)))
                            End If

                        End If
                    End If

                End If
            End If

            ' Reached for items that are not Dokument and for elements of neither known type,
            ' which are hidden.
            Return False
        End Function
    End Class

End Class
