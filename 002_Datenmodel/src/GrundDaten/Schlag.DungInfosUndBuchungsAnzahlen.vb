' Extends the Schlag record with its fertiliser balance, a colour-coded requirement display and
' summary holders for bookings. GetDungInfos makes two passes over the field's booking
' assignments. The first pass picks a reference date from bookings that are not catch-crop
' bookings. The second pass adds grazing, mineral and organic nutrient inputs, per unit of field
' area, into a DuengeInformationen that also carries the current requirement calculation.
' DuengeBedarf turns AktuelleRechnung into a display value and colour, and RefreshDungInfo drops
' the cached info and notifies bindings so these are read again. Other members give the earliest
' booking date, the main crop and the IstHofstelle test, plus holder classes for booking counts
' and three-year organic fertiliser data.
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Buchen

Namespace GrundDaten

    Partial Public Class Schlaege
        Inherits DatenMaster

        Partial Public Class Schlag
            Inherits SchlagSatzMaster

#Region "Eigenschaften"

#End Region

#Region "Functions Sub"


            ''' <summary>
            ''' Builds a fresh DuengeInformationen on each call from the displayed assignments in
            ''' BuchungsZuordnungen. As a side effect it rewrites ZuZwischenfrucht on the
            ''' assignments it inspects.
            ''' </summary>
            Public Function GetDungInfos(Ebene As Integer) As DuengeInformationen
                Dim n As Integer
                Dim m As Integer
                ' Ebene picks which Sammelbuchung status values count. 0 and 1 both admit status 0
                ' or 1, and 2 admits only status 2. Any other value leaves n and m at their
                ' default 0, so only status 0 passes.
                If Ebene = 0 Then
                    n = 0
                    m = 1
                ElseIf Ebene = 1 Then
                    n = 0
                    m = 1
                ElseIf Ebene = 2 Then
                    m = 2
                    n = 2
                End If

                ' Stellt Dünge Informationen zusammen
                Dim SchlagInfo As New DuengeInformationen()
                SchlagInfo.BedarfsWert = AktuelleRechnung

                ' LastDatum stays Nothing when no assignment qualifies, and that turns off the
                ' 20-day check in the second loop.
                Dim LastDatum As Date?
                ' Only assignments tied to this field or to no field count here. Each qualifying
                ' element overwrites LastDatum, so it ends as the date of the last match in
                ' collection order, not the earliest or latest date.
                For Each ZUO In BuchungsZuordnungen.DataCollection
                    If ZUO.Anzeigen Then
                        If ZUO.Sammelbuchung.Anzeigen Then
                            If ZUO.Sammelbuchung.Status = n Or ZUO.Sammelbuchung.Status = m Then
                                If ZUO.Satz Is Me Or ZUO.Satz Is Nothing Then
                                    For Each element In ZUO.Sammelbuchung.Details
                                        Dim ED = TryCast(element, BeDetail)
                                        If ED IsNot Nothing AndAlso ED.Anzeigen AndAlso Not ED.IstZwischenfrucht Then
                                            LastDatum = ZUO.Datum
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                Next

                ' Unlike the first loop, this pass does not filter on ZUO.Satz.
                For Each ZUO In BuchungsZuordnungen.DataCollection
                    If ZUO.Anzeigen Then
                        If ZUO.Sammelbuchung.Anzeigen Then
                            If ZUO.Sammelbuchung.Status = n Or ZUO.Sammelbuchung.Status = m Then

                                For Each element In ZUO.Sammelbuchung.Details
                                    If element.Anzeigen Then
                                        Dim WD = TryCast(element, WeideDetail)
                                        ' A grazing detail is balanced as grazing only when the
                                        ' main crop is missing or not marked Weide. On a Weide
                                        ' crop, a WeideDetail falls through to the fertiliser
                                        ' checks below by way of its Mittel.
                                        If (Hauptkultur Is Nothing OrElse Hauptkultur.Weide = False) AndAlso WD IsNot Nothing Then
                                            Dim CatDetail = WD
                                            If CatDetail.Tierart.DungInfo IsNot Nothing Then
                                                ' NTage turns animals, days and hours into
                                                ' whole-year animal equivalents. For example, 10
                                                ' animals for 30 days at 8 hours give 10*30*8/8760 ≈
                                                ' 0.274, which then scales the per-animal N, P, K
                                                ' and Mg of the Tierart. Effective N is total
                                                ' grazing N times WeideWirksamkeit.
                                                Dim NTage As Double = CatDetail.Stunden * CatDetail.Tage * CatDetail.Tierzahl / (365 * 24)
                                                Dim Nweide As Double = CatDetail.Tierart.DungInfo.N * NTage
                                                SchlagInfo.WeideNges += Nweide
                                                SchlagInfo.WeideNver += Nweide * CatDetail.Tierart.DungInfo.WeideWirksamkeit
                                                SchlagInfo.WeideP += CatDetail.Tierart.DungInfo.P * NTage
                                                SchlagInfo.WeideK += CatDetail.Tierart.DungInfo.K * NTage
                                                SchlagInfo.WeideMg += CatDetail.Tierart.DungInfo.Mg * NTage
                                            End If
                                            ' HatBeweidung is set even when the Tierart has no
                                            ' DungInfo, so grazing is flagged without adding any
                                            ' nutrients.
                                            SchlagInfo.HatBeweidung = True


                                            Continue For
                                        End If
                                        Dim Minduenger = TryCast(element.Mittel, MineralDuenger)
                                        If Minduenger IsNot Nothing Then
                                            ' A mineral amount is content times Dichte times
                                            ' GrundMenge, scaled by the treated share of the field
                                            ' (Einsatzflaeche / Flaeche), divided by 100 and
                                            ' multiplied by the assignment's Faktor. For example,
                                            ' NGehalt 27, Dichte 1 and GrundMenge 300 on the whole
                                            ' field with Faktor 1 give 27*300/100 = 81. Effective
                                            ' N also multiplies by NWirksamkeit.
                                            SchlagInfo.MdN += Minduenger.NGehalt * Minduenger.Dichte * element.GrundMenge * ZUO.Einsatzflaeche / Flaeche / 100 * ZUO.Faktor
                                            SchlagInfo.MdNwirk += Minduenger.NGehalt * Minduenger.NWirksamkeit * Minduenger.Dichte * element.GrundMenge * ZUO.Einsatzflaeche / Flaeche / 100 * ZUO.Faktor
                                            SchlagInfo.MdP += Minduenger.PGehalt * Minduenger.Dichte * element.GrundMenge * ZUO.Einsatzflaeche / Flaeche / 100 * ZUO.Faktor
                                            SchlagInfo.MdK += Minduenger.KGehalt * Minduenger.Dichte * element.GrundMenge * ZUO.Einsatzflaeche / Flaeche / 100 * ZUO.Faktor
                                            SchlagInfo.MdMg += Minduenger.MgGehalt * Minduenger.Dichte * element.GrundMenge * ZUO.Einsatzflaeche / Flaeche / 100 * ZUO.Faktor
                                            SchlagInfo.MdS += Minduenger.SGehalt * Minduenger.Dichte * element.GrundMenge * ZUO.Einsatzflaeche / Flaeche / 100 * ZUO.Faktor
                                            SchlagInfo.MdB += Minduenger.BGehalt * Minduenger.Dichte * element.GrundMenge * ZUO.Einsatzflaeche / Flaeche / 100 * ZUO.Faktor
                                            SchlagInfo.MdMn += Minduenger.MnGehalt * Minduenger.Dichte * element.GrundMenge * ZUO.Einsatzflaeche / Flaeche / 100 * ZUO.Faktor
                                            SchlagInfo.MdZn += Minduenger.ZnGehalt * Minduenger.Dichte * element.GrundMenge * ZUO.Einsatzflaeche / Flaeche / 100 * ZUO.Faktor

                                            Continue For
                                        End If
                                        Dim Wirtduenger = TryCast(element.Mittel, WirtschaftsDuenger)
                                        ' The flag is reset for every element before the date
                                        ' test, so the value left on ZUO reflects the last element
                                        ' inspected.
                                        ZUO.ZuZwischenfrucht = False
                                        ' A non-mineral booking dated before October of the year
                                        ' before harvest, on a field with catch-crop cultivation,
                                        ' is marked as catch-crop fertilisation. It is left out of
                                        ' this balance unless the 20-day check below clears the
                                        ' flag.
                                        If ZUO.Datum.Month < 10 AndAlso ZUO.Datum.Year = Erntejahr - 1 AndAlso ZwischenfruchtAnbau() <> 0 Then
                                            ZUO.ZuZwischenfrucht = True

                                            ' The flag is cleared when the booking lies within 20
                                            ' days either side of LastDatum. For example, a
                                            ' booking on 1 September with LastDatum on 15
                                            ' September is 14 days apart, so it is counted in the
                                            ' balance.
                                            If LastDatum IsNot Nothing AndAlso Math.Abs(DateDiff(DateInterval.Day, ZUO.Datum, CDate(LastDatum))) < 20 Then
                                                ZUO.ZuZwischenfrucht = False

                                            End If

                                            ' Flagged elements are skipped whether or not their
                                            ' Mittel is a WirtschaftsDuenger.
                                            If ZUO.ZuZwischenfrucht Then Continue For
                                        End If
                                        If Not ZUO.ZuZwischenfrucht Then
                                            If Wirtduenger IsNot Nothing Then
                                                ' Organic amounts use no density and divide by 1000
                                                ' instead of 100. NGehalt 4 and GrundMenge 25000 on
                                                ' the whole field with Faktor 1 give 4*25000/1000 =
                                                ' 100. Effective N comes from Nwirksam, using the
                                                ' main crop's category key (Nothing when there is no
                                                ' main crop) and the booking year. Elements whose
                                                ' Mittel is neither fertiliser type add nothing.
                                                SchlagInfo.WdNges += Wirtduenger.NGehalt * element.GrundMenge * ZUO.Einsatzflaeche / Flaeche / 1000 * ZUO.Faktor
                                                SchlagInfo.WdNver += Wirtduenger.Nwirksam(Hauptkultur?.Kulturgruppe.KulturKategorie.Key, ZUO.Datum.Year) * element.GrundMenge * ZUO.Einsatzflaeche / Flaeche / 1000 * ZUO.Faktor
                                                SchlagInfo.WdP += Wirtduenger.PGehalt * element.GrundMenge * ZUO.Einsatzflaeche / Flaeche / 1000 * ZUO.Faktor
                                                SchlagInfo.WdK += Wirtduenger.KGehalt * element.GrundMenge * ZUO.Einsatzflaeche / Flaeche / 1000 * ZUO.Faktor
                                                SchlagInfo.WdMg += Wirtduenger.MgGehalt * element.GrundMenge * ZUO.Einsatzflaeche / Flaeche / 1000 * ZUO.Faktor
                                                Continue For
                                            End If
                                        End If
                                    End If
                                Next
                            End If

                        End If
                    End If
                Next

                Return SchlagInfo

            End Function
            ''' <summary>
            ''' Setzt die Dünge Informationen zurück
            ''' </summary>
            Public Overrides Sub RefreshDungInfo()
                ' Clearing the cache and raising change notifications for these three names makes
                ' bound views re-read them. DuengeBedarf itself is recomputed on every get.
                _DuengeInfo = Nothing
                OnPropertyChanged("AktuelleRechnung")
                OnPropertyChanged("DuengeInfo")
                OnPropertyChanged("DuengeBedarf")
            End Sub

            ''' <summary>
            ''' Holds what is shown in the display. Wert is either a number or a marker string,
            ''' Background is a ready brush and Farbe is the bare colour. Farbe stays Nothing in the
            ''' "Satz" case.
            ''' </summary>
            Public Class DungeBedInfo
                Public Property Wert As Object
                Public Property Background As System.Windows.Media.Brush
                Public Property Farbe As Object
            End Class
            Public ReadOnly Property DuengeBedarf As DungeBedInfo
                Get
                    Dim Ret As New DungeBedInfo
                    ' And and AndAlso share precedence and run left to right, so SatzListe is
                    ' tested even when Hauptkultur is Nothing, but the condition is then False. A
                    ' crop in category "G" that has a SatzListe shows "Satz" instead of a
                    ' requirement.
                    If Hauptkultur IsNot Nothing AndAlso Hauptkultur.Kulturgruppe.KulturKategorie.Key = "G" And SatzListe IsNot Nothing Then
                        Ret.Background = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.LightSteelBlue)
                        Ret.Wert = "Satz"
                    Else
                        ' The remaining cases are as follows. With no calculation it shows "?" in
                        ' yellow. With NBedarf and Nmin it is green, and with NBedarf but no Nmin
                        ' it is orange. Without NBedarf it shows "??" in red. A new brush is
                        ' created on every read.
                        Dim Bedarf = AktuelleRechnung
                        If Bedarf Is Nothing Then
                            Ret.Background = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.LightGoldenrodYellow)
                            Ret.Farbe = System.Windows.Media.Colors.LightGoldenrodYellow
                            Ret.Wert = "?"
                        Else
                            If Bedarf.NBedarf IsNot Nothing Then
                                Ret.Wert = Bedarf.NBedarf
                                If Bedarf.Nmin IsNot Nothing Then
                                    Ret.Background = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.LightGreen)
                                    Ret.Farbe = System.Windows.Media.Colors.LightGreen
                                Else
                                    Ret.Background = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Orange)
                                    Ret.Farbe = System.Windows.Media.Colors.Orange
                                End If
                            Else
                                Ret.Background = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Red)
                                Ret.Farbe = System.Windows.Media.Colors.Red
                                Ret.Wert = "??"
                            End If
                        End If

                    End If

                    Return Ret
                End Get
            End Property
            Public Function GetErstesDatum() As Date?
                Try
                    ' Only assignments whose Sammelbuchung Bereich is below 8 count. Min over an
                    ' empty sequence throws, so when nothing matches, the catch supplies the
                    ' fallback date.
                    Dim bisDatum = (From Z In BuchungsZuordnungen.Values Where Z.Anzeigen AndAlso Z.Sammelbuchung.Anzeigen AndAlso Z.Sammelbuchung.Bereich < 8 Select Z.Datum).Min()
                    Return bisDatum

                Catch ex As Exception
                    ' CDate parses this string under the current culture, so it reads as 1 March
                    ' of Erntejahr only where day.month order applies. Any other exception raised
                    ' by the query also ends up here.
                    Return CDate("1.3." & Erntejahr)
                End Try
            End Function

            Public Overrides Function AngebauteKultur() As Kulturen.Kultur
                Return Hauptkultur
            End Function
            ''' <summary>
            ''' Returns True only when a main crop exists, its Id is set and its AltId equals 240.
            ''' </summary>
            Public Overrides Function IstHofstelle() As Boolean
                Dim a = Hauptkultur
                If a Is Nothing Then
                    Return False
                End If
                If a.Id Is Nothing Then
                    Return False
                End If
                Dim akID = 240
                If Hauptkultur.AltId = akID Then
                    Return True
                Else
                    Return False
                End If
            End Function

            ''' <summary>
            ''' Holds one BZahl per BuchungsBereich, each created already tagged with its area, so a
            ''' fresh instance holds zero counts ready to fill. ADok is the counter for
            ''' BuchungsBereich.Unbekannt.
            ''' </summary>
            Public Class BuchungsAnzahlen

#Region "Properties"
                Public Property MM As New BZahl(BuchungsBereich.Mechanisch)
                Public Property BE As New BZahl(BuchungsBereich.Bestellung)
                Public Property PS As New BZahl(BuchungsBereich.Pflanzenschutz)
                Public Property MD As New BZahl(BuchungsBereich.Mineraldüngung)
                Public Property WD As New BZahl(BuchungsBereich.Wirtschaftsdünger)
                Public Property WE As New BZahl(BuchungsBereich.Weide)
                Public Property KO As New BZahl(BuchungsBereich.Kontrolle)
                Public Property ER As New BZahl(BuchungsBereich.Ernte)
                Public Property WA As New BZahl(BuchungsBereich.Wassergabe)
                ''' <summary>
                ''' autodok test
                ''' </summary>
                Public Property ADok As New BZahl(BuchungsBereich.Unbekannt)
                Public Property BR As New BZahl(BuchungsBereich.Beratung)
                Public Property AG As New BZahl(BuchungsBereich.ArtenReichtum)
                Public Property Nmin As New BZahl(BuchungsBereich.NminWert)
                Public Property SO As New BZahl(BuchungsBereich.SonstigeKosten)
#End Region

                Public Class BZahl
                    Public Property Bereich As BuchungsBereich
#Region "constructor"
                    Public Sub New(bereich As BuchungsBereich)
                        Me.Bereich = bereich
                    End Sub
#End Region

#Region "property"
                    ''' <summary>
                    ''' Real is nullable, so "no count" can be told apart from zero. The other three
                    ''' counts default to 0.
                    ''' </summary>
                    Public Property Real As Integer?
                    Public Property Auftrag As Integer
                    Public Property Planung As Integer
                    Public Property Autodok As Integer


#End Region

#Region "readonly Property"
                    Public ReadOnly Property HatZusatz As Boolean
                        Get
                            ' Real is left out here. The result is True when the Auftrag, Planung
                            ' and Autodok counts sum above zero, so 0+2+0 gives True.
                            Dim Ret = Me.Auftrag + Me.Planung + Me.Autodok
                            Return Ret > 0
                        End Get
                    End Property
#End Region

                End Class

            End Class

            Partial Public Class Organische3JahresDuengerWerte
                ''' <summary>
                ''' Each entry pairs a booking detail with its BMTyp. Both lists start empty, so
                ''' callers can add to them without creating them first.
                ''' </summary>
                Public Property DetailListe As New List(Of DetailDaten)



                Public Property Keine3Kompostjahre As Boolean
                Public Property KeineVorjahreswerte As Boolean
                Public Property FehlerhafteDuenger As New List(Of WirtschaftsDuenger)

                Partial Public Class DetailDaten
                    Public Property Detail As BuchungsDetailElementMaster
                    Public Property Typ As BMTyp
                End Class
            End Class

#End Region

        End Class


    End Class


End Namespace
