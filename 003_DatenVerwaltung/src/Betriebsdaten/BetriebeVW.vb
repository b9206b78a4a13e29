' Manages the list of farms. The constructor wraps the model's farm collection in a
' ListCollectionView, and a nested filter object decides which entries it shows, based on partner
' status, the empty Id and a visibility mode. Changing FilterModus, or a MapObjectChanged event
' from the farm data, applies that filter again. Edit and delete requests from the view load the
' farm by Id into AktuellerBetrieb, show a dialog and save. Saving a farm first looks up its
' coordinates with a geocoding web service, and AllowNeuBetrieb caps the number of own farms at
' the value in the program configuration.
Imports Datenmodel
Imports System.Windows.Data
Namespace Betriebsdaten

    Public Class BetriebeVW
        Inherits DatenViewMaster

        ''' <summary>
        ''' Predicate for BetriebsView: any item that is not a Betrieb is hidden.
        ''' </summary>
        Public Class BetriebeFilter
            Public Property ShowAlle As Boolean = False
            Public Property FilterModus As FilterModi

            Public Property ShowPartner As Boolean = False
            Public Function Filter(item As Object) As Boolean
                Dim FBetrieb As Datenmodel.GrundDaten.Betriebe.Betrieb = TryCast(item, Datenmodel.GrundDaten.Betriebe.Betrieb)
                If Not FBetrieb Is Nothing Then
                    If FBetrieb.IstPartner AndAlso ShowPartner = False Then Return False
                    ' The farm whose Id is the empty Guid is hidden unless ShowAlle is set.
                    If Not ShowAlle AndAlso Guid.Empty = FBetrieb.Id Then Return False
                    ' Aktiv shows only farms with Anzeigen set and Ausgeblendet only those without
                    ' it; any other mode lets every remaining farm through.
                    If FilterModus = FilterModi.Aktiv Then
                        Return FBetrieb.Anzeigen
                    ElseIf FilterModus = FilterModi.Ausgeblendet Then
                        Return Not (FBetrieb.Anzeigen)
                    End If
                    Return True
                End If
                Return False
            End Function
        End Class
        Public Overrides Function GetControl() As System.Windows.Controls.UserControl
            ' Setting the property rather than the field also copies the mode into the filter and
            ' applies it before the view is handed out.
            FilterModus = FilterModi.Aktiv
            Dim VM As New ucBetriebVW
            VM.DataContext = Me
            Return VM
        End Function
        Public Overrides Sub Show()
            MyBase.Show()
            Dim w As New fwpContainerWindow
            w.ChildContainer.Children.Add(GetControl())
            w.Title = "Betriebe"
            w.ShowDialog()
            ' Raised after the modal dialog closes, because edit and delete calls made inside it
            ' reassign AktuellerBetrieb.
            OnPropertyChanged("AktuellerBetrieb")
        End Sub
        Public ReadOnly Property EnumAnzeigeFilter As IEnumerable(Of FilterModi)
            Get
                Return [Enum].GetValues(GetType(FilterModi)).Cast(Of FilterModi)()
            End Get
        End Property

        Dim _FModus As FilterModi
        Public Property FilterModus As FilterModi
            Get
                Return _FModus
            End Get
            Set(value As FilterModi)
                _FModus = value
                BetriebFilter.FilterModus = _FModus

                FiltereBetriebe()
            End Set
        End Property
        Public Sub New()
            ' Assigning the WithEvents field hooks MapObjectChanged, so later changes to the farm
            ' data filter the view again.
            BetriebListe = DModell.Grunddaten.Betriebe
            BetriebsView = New ListCollectionView(DModell.Grunddaten.Betriebe.BetriebsListe.DataCollection)
            BetriebFilter = New BetriebeFilter
        End Sub
        Dim BetriebFilter As BetriebeFilter
        Private WithEvents BetriebListe As Datenmodel.GrundDaten.Betriebe
        Private Sub BetriebListe_MapObjectChanged(ID As Guid) Handles BetriebListe.MapObjectChanged
            FiltereBetriebe()
        End Sub
        Private Sub FiltereBetriebe()


            ' Assigning Filter makes the view check every item again, even when the same predicate
            ' is set; this is how changed data or a new mode takes effect.
            BetriebsView.Filter = AddressOf BetriebFilter.Filter
        End Sub

        Public Property AktuellerBetrieb As Datenmodel.GrundDaten.Betriebe.Betrieb
        Public Sub OnBetriebEdit(Neu As Boolean, Optional Id As Guid = Nothing)
            If Not Neu Then
                AktuellerBetrieb = DModell.Grunddaten.Betriebe.GetElement(Id)
                If AktuellerBetrieb Is Nothing Then Exit Sub
            End If
            Dim VM As New VMBetrieb
            If Neu Then
                ' A new farm is refused while the farm with the Id derived from value 1 still
                ' carries the name Betriebsname.
                Dim ErsteId As Guid = Datenmodel.Stuff.KeyFunktionen.GetUUIDfromValue(Datenmodel.Stuff.KeyFunktionen.UUIDArt.Betrieb, 1).Value
                Dim B As Datenmodel.GrundDaten.Betriebe.Betrieb = DModell.Grunddaten.Betriebe.GetElement(ErsteId)
                If Not B Is Nothing AndAlso B.Kontakt.Name = "Betriebsname" Then
                    MsgBox("Bitte zuerst die Daten des ersten Betriebes ergänzen!", MsgBoxStyle.Information, "ProFlura")
                    Exit Sub
                End If
                VM.Daten = New Datenmodel.GrundDaten.Betriebe.Betrieb(DModell.Grunddaten.Betriebe) With {.Kontakt = New Datenmodel.GrundDaten.Kontakte.Kontakt(DModell.Grunddaten.Kontakte,
                                                                                                                                                   Datenmodel.GrundDaten.KontakType.Betrieb)}
                VM.Daten.BetriebsTyp = DModell.Stammdaten.BetriebsTyp.GetElement(1)
            Else
                ' Edits go to the object returned by Clone, and it is saved only when the dialog
                ' returns True.
                VM.Daten = AktuellerBetrieb.Clone
            End If
            Dim w As New fwpBetrieb
            w.DataContext = VM

            If w.ShowDialog Then
                ' Coordinates are looked up on every save; a failed lookup keeps any earlier
                ' position, while an address without results stores Nothing.
                VM.Daten.GeoPosition = GetStandort(VM.Daten)
                VM.Daten.Speichern()
            End If

            ' The number of visible farms may have changed, so the view checks again whether
            ' another new farm is allowed.
            OnPropertyChanged("AllowNeuBetrieb")
        End Sub
        ''' <summary>
        ''' Returns "lat, lng" of the first geocoding result, Nothing when there is no result, or the
        ''' farm's stored position when any step throws or the service answers with an error.
        ''' </summary>
        Private Function GetStandort(Betrieb As Datenmodel.GrundDaten.Betriebe.Betrieb) As String
            Dim Result As String
            Result = Nothing
            Try
                ' The address is built as street, comma, postal code and town, then escaped for
                ' the query string.
                Dim sKoord As String = Betrieb.Kontakt.Strasse & ", " & Betrieb.Kontakt.PLZ & " " & Betrieb.Kontakt.Ort
                Dim url As String = String.Format("https://maps.googleapis.com/maps/api/geocode/xml?address={0}&sensor=false&key=YOUR_API_KEY", Uri.EscapeDataString(sKoord))
                Dim request As System.Net.HttpWebRequest
                request = System.Net.HttpWebRequest.Create(url)
                request.UserAgent = "Mozilla/5.0 (Windows NT 6.1; WOW64; rv:55.0) Gecko/20100101 Firefox/55.0"
                request.Accept = "text/html,application/xhtml+xml,application/xml;q=0.9,*/*;q=0.8"
                request.AutomaticDecompression = System.Net.DecompressionMethods.GZip Or System.Net.DecompressionMethods.Deflate
                request.Headers.Add("Upgrade-Insecure-Requests", "1")
                Using response As System.Net.HttpWebResponse = request.GetResponse
                    Using dataStream As System.IO.Stream = response.GetResponseStream
                        Dim xDoc = XDocument.Load(dataStream)
                        ' If the response has no GeocodeResponse root, this throws, and the catch
                        ' keeps the stored position.
                        Dim resultNode = xDoc.Element("GeocodeResponse").Element("result")
                        If Not resultNode Is Nothing Then
                            Dim locationNode = resultNode.Element("geometry").Element("location")
                            Dim eLat = locationNode.Element("lat")
                            Dim eLng = locationNode.Element("lng")
                            Result = eLat.Value & ", " & eLng.Value
                        ElseIf CStr(xDoc.Element("GeocodeResponse").Element("status")) <> "ZERO_RESULTS" Then
                            Result = Betrieb.GeoPosition
                        End If
                    End Using
                End Using
            Catch ex As Exception
                Result = Betrieb.GeoPosition
            End Try
            Return Result
        End Function

        Public ReadOnly Property AllowNeuBetrieb As Boolean
            Get


                ' Counts own farms that are shown and have a real Id, so partners, hidden farms
                ' and the empty-Id entry are left out. For example, with a limit of 2, one such
                ' farm allows a new one and two do not.
                Dim c = (From B As Datenmodel.GrundDaten.Betriebe.Betrieb In DModell.Grunddaten.Betriebe.BetriebsListe.Values
                         Where B.IstPartner = False AndAlso B.Anzeigen = True AndAlso B.Id <> Guid.Empty).Count

                Return c < DModell.ProgrammConfig.BetriebeMultibetrieb

            End Get
        End Property
        Public Sub OnBetriebDelete(Id As Guid)
            AktuellerBetrieb = DModell.Grunddaten.Betriebe.GetElement(Id)
            If AktuellerBetrieb Is Nothing Then Exit Sub
            ' Deleting sets the geloescht flag and saves the farm; nothing is removed from the
            ' collection here.
            If MsgBox(AktuellerBetrieb.Name & " löschen?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "ProFlura") = MsgBoxResult.Yes Then
                AktuellerBetrieb.geloescht = True
                AktuellerBetrieb.Speichern()
            End If
        End Sub


        Public Property BetriebsView As ListCollectionView
    End Class
End Namespace
