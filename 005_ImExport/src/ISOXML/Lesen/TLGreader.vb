' Reads one ISOXML time log: an XML header that describes which position fields and data columns
' each record carries, then the matching binary file of records. The XML tree is walked
' recursively to fill a TLGinfo with position flags and a numbered list of DLV entries. The binary
' scan depends on that list, because each record's column byte indexes into it. While scanning,
' the track is split into segments whenever the on/off status flips, counter records are assigned
' to fields by point-in-area tests, and counter increases are summed per field, device and
' identifier into the task given to the constructor.
Imports System.IO
Imports System.Xml
Imports System.Text.RegularExpressions
Imports ImExport.ISOXML.Element
Imports Datenmodel
Imports Datenmodel.GrundDaten.Schlaege


Namespace ISOXML.Lesen
	''' <summary>
	''' LastSchlag and OldDatei are not reset by ReadTLG, so reusing an instance carries the field
	''' cache and the last baseline file over to the next log.
	''' </summary>
	Public Class TLGreader
		Inherits ViewModelMaster

#Region "Properties"

		''' <summary>
		''' Supplies the TASKDATA path, the element-to-device map, the machine list and the fallback
		''' field.
		''' </summary>
		Private Parent As TaskDataAnalyse
		''' <summary>
		''' Receives everything this reader produces: track segments, status points, work times,
		''' per-field totals and records.
		''' </summary>
		Private ParentTSK As TSKinfo
		Private xTLG As TLGinfo
		Private TLGname As String
#End Region

#Region "Construktor Definition"

		Public Sub New(p As TaskDataAnalyse, T As TSKinfo)
			Parent = p
			ParentTSK = T
		End Sub
#End Region

#Region "Function"

		''' <summary>
		''' File is a base name; File.xml and File.bin are both looked for next to the TASKDATA
		''' file. If the XML is absent, the returned TLGinfo has only File set and no binary read
		''' happens.
		''' </summary>
		Public Function ReadTLG(File As String) As TLGinfo
			xTLG = New TLGinfo
			xTLG.File = File
			Dim fn As String = Path.Combine(Path.GetDirectoryName(Parent.TaskDataPfad), File & ".xml")
			Dim xDoc As New XmlDocument
			xDoc.XmlResolver = Nothing
			If IO.File.Exists(fn) = True Then
				xDoc.Load(fn)
				Read(xDoc.DocumentElement)
				' Set before the binary scan because every record is stamped with it.
				TLGname = File
				ReadBindata(Path.Combine(Path.GetDirectoryName(Parent.TaskDataPfad), File & ".bin"))
			End If
			Return xTLG
		End Function

#End Region

#Region "private methoden"


		Private Sub Read(node As XmlNode)
			' Not anchored, so any node whose name contains a match such as "P12_Xyz" is skipped
			' together with its whole subtree.
			Dim SucRegex As New Regex("P[0-9]*_[A-Z,a-z]*")


			Dim Match As Match = SucRegex.Match(node.Name)
			If Not Match.Success = True Then
				If node.NodeType = XmlNodeType.Element Then


					Select Case node.Name

						Case "PTN"
							' Only the presence of each attribute counts; its value is ignored.
							For Each xAtt As XmlAttribute In node.Attributes
								Select Case xAtt.Name
									Case "A"
										xTLG.GPSInfo.A = True
									Case "B"
										xTLG.GPSInfo.B = True
									Case "C"
										xTLG.GPSInfo.C = True
									Case "D"
										xTLG.GPSInfo.D = True
									Case "E"
										xTLG.GPSInfo.E = True
									Case "F"
										xTLG.GPSInfo.F = True
									Case "G"
										xTLG.GPSInfo.G = True
									Case "H"
										xTLG.GPSInfo.H = True
									Case "I"
										xTLG.GPSInfo.I = True
								End Select
							Next
							' Runs after all flags are set, since the header layout depends on all
							' of them.
							xTLG.CalculateHeaderLength()
						' DLVs are numbered in document order, and that number is what a binary
						' column byte refers to.
						Case "DLV"
							Dim DLV As New DLV
							For Each xAtt As XmlAttribute In node.Attributes
								Select Case xAtt.Name
									Case "A"
										' Upper-cased so it compares with "008D" and the entries
										' in DDIs.
										DLV.DDIid = xAtt.Value.ToUpper
									Case "C"
										DLV.DETid = xAtt.Value

										DLV.DET = Parent.DET2DVC.Item(xAtt.Value).DETs.Item(xAtt.Value)

									Case "D"
										DLV.ParameterGroup = CInt(xAtt.Value)
									Case "E"
										DLV.StartBit = CInt(xAtt.Value)
									Case "F"
										DLV.StopBit = CInt(xAtt.Value)

								End Select
							Next
							' Resolved after the attribute loop because it needs both DETid and
							' DDIid; FirstOrDefault yields Nothing when the device has no matching
							' entry.
							DLV.DDI = Parent.DET2DVC.Item(DLV.DETid).DPDs.FirstOrDefault(Function(DD) DD.DDI = DLV.DDIid)

							xTLG.DLVs.Item(xTLG.DLVcount) = DLV
							xTLG.DLVcount += 1

					End Select

					If node.HasChildNodes Then
						For Each n As XmlNode In node.ChildNodes
							Read(n)
						Next
					End If
				End If
			End If

		End Sub

#End Region

#Region "Bin File scannen"

		''' <summary>
		''' The only identifiers treated as cumulative counters; all other columns except status are
		''' skipped.
		''' </summary>
		Private ReadOnly DDIs As New List(Of String) From {"0050", "0051", "0052", "0074", "004B"}
		''' <summary>
		''' Last counter reading per device and identifier, rebuilt with zeros at the start of each
		''' binary file.
		''' </summary>
		Private LastValues As Dictionary(Of DVCinfo, Dictionary(Of String, Integer))
		Private OldDatei As String

		Private Sub ReadBindata(Datei As String)
			Dim BinFile As New IO.FileStream(Datei, FileMode.Open)
			Dim fileReader As New BinaryReader(BinFile)
			Dim FileDaten(BinFile.Length - 1) As Byte
			For i As Integer = 0 To BinFile.Length - 1
				FileDaten(i) = fileReader.ReadByte()
			Next
			fileReader.Close()
			BinFile.Close()

			Dim t As Integer = 0
			Dim PrevBinValue As TLGinfo.BinValue = Nothing
			Dim TmpCounter As Integer
			Dim TeilSpur As New TLGinfo.TeilSpur
			' Points recorded before the first status change go into this initial segment.
			ParentTSK.Fahrspur.Add(TeilSpur)
			Dim sw As Boolean
			Dim SwPoint As TLGinfo.StatusWechselPunkt = Nothing
			LastValues = Nothing
			LastValues = CreateLastValuesList()
			Dim Reccount As Integer = 0
			' At least 8 bytes must remain: 4 for milliseconds, 2 for days, plus more.
			Do While t < FileDaten.Length - 7
				Reccount += 1
				Dim BinV As New TLGinfo.BinValue
				BinV.Count = Reccount
				BinV.TLGDatei = TLGname
				Dim Zeit As Integer = BitConverter.ToInt32(FileDaten, t)
				t += 4
				Dim Tage As Int16 = BitConverter.ToInt16(FileDaten, t)
				BinV.Datum = BinV.Datum.AddDays(722814 + Tage)
				BinV.Datum = BinV.Datum.AddMilliseconds(Zeit)
				' Only the first record of the first log read sets the start, as later ones find
				' it already filled.
				If ParentTSK.ZeitenErkannt = False Then
					If ParentTSK.ArbeitsBeginn Is Nothing Then
						ParentTSK.ArbeitsBeginn = BinV.Datum
					End If
				End If
				t += 2

				If xTLG.GPSInfo.A = True Then
					If t + 4 > FileDaten.Length - 1 Then
						Exit Do
					End If
					Dim x As Double
					Dim y As Double
					' Stored as a scaled integer: 485123456 becomes 48.5123456. If flag B is
					' absent, x stays 0.
					y = BitConverter.ToInt32(FileDaten, t) / 10000000
					t += 4

					If xTLG.GPSInfo.B = True Then
						If t + 4 > FileDaten.Length - 1 Then
							Exit Do
						End If
						x = BitConverter.ToInt32(FileDaten, t) / 10000000
						t += 4
					End If
					BinV.Position = New Punkt(x, y)
					' A point joins the drawn track only if both coordinates lie between 1 and 80
					' in magnitude, so a record at x = 0 keeps its Position but is not drawn.
					If Math.Abs(x) < 80 AndAlso Math.Abs(y) < 80 AndAlso Math.Abs(x) > 1 AndAlso Math.Abs(y) > 1 Then
						TeilSpur.Fahrspur.Add(BinV.Position)
					End If
				End If
				t += xTLG.GPSoffset
				If t + 1 > FileDaten.Length - 1 Then
					Exit Do
				End If
				' Each column takes 5 bytes: one DLV index and a 4-byte value.
				Dim SpaltenCount As Byte = FileDaten(t)
				t += 1
				Dim WertCount As Integer = 0
				Dim NeueBasis As Boolean = False

				For i As Integer = 0 To SpaltenCount - 1
					If t + 5 > FileDaten.Length Then
						Exit Do
					End If
					Dim x4 As Integer


					Dim DVC As Byte = FileDaten(t)
					' An index beyond the known DLVs ends the whole scan, not just this record.
					If DVC >= xTLG.DLVcount Then
						Exit Do
					End If
					t += 1
					Dim DVCid As DVCinfo = Parent.DET2DVC(xTLG.DLVs.Item(DVC).DETid)
					' Columns of irrelevant devices are ignored, but t still advances 4 bytes
					' below.
					If DVCid.IstRelevant = True Then

						Select Case xTLG.DLVs.Item(DVC).DDIid
							Case "008D" '"Summenoperating Status V4"

								x4 = BitConverter.ToInt32(FileDaten, t)

								' Status is ORed across columns: one non-zero column makes the
								' record On.
								If BinV.Status = False Then
									BinV.Status = (x4 <> 0)
								End If
								WertCount += 1
							Case Else
								If DDIs.Contains(xTLG.DLVs.Item(DVC).DDIid) Then
									Dim xInt As Integer = BitConverter.ToInt32(FileDaten, t)
									xTLG.DLVs(DVC).Value = xInt
									BinV.Values(xTLG.DLVs(DVC)) = New TLGinfo.BinWert(xInt, xTLG.DLVs.Item(DVC).DDI.DVP)

									If BinV.Geprüft = False Then
										PunktPrüfen(BinV)
									End If
									' The baseline is reset to the current reading when the field
									' has no totals yet or a new file starts, for every counter of
									' that record, so that first reading adds nothing to the
									' field's total.
									If NeueBasis OrElse Not (BinV Is Nothing OrElse ParentTSK.MengenMAP.ContainsKey(BinV.Schlag)) OrElse OldDatei <> Datei Then
										NeueBasis = True
										OldDatei = Datei
										If ParentTSK.MengenMAP.ContainsKey(BinV.Schlag) = False Then
											ParentTSK.MengenMAP(BinV.Schlag) = CreateLastValuesList()
										End If
										LastValues(DVCid)(xTLG.DLVs(DVC).DDIid) = xInt

									End If
									' Only increases are added. Readings 100, 150, 120, 170 add 0,
									' 50, nothing (baseline stays 150), then 20, a total of 70.
									If LastValues(DVCid)(xTLG.DLVs(DVC).DDIid) < xInt Then
										ParentTSK.MengenMAP(BinV.Schlag)(DVCid)(xTLG.DLVs(DVC).DDIid) += (xInt - LastValues(DVCid)(xTLG.DLVs(DVC).DDIid))
										LastValues(DVCid)(xTLG.DLVs(DVC).DDIid) = xInt
									End If
								End If
						End Select
					End If
					t += 4
				Next

				' Records without a status column inherit the status of the last record that had
				' one; the first record becomes that reference either way.
				If WertCount = 0 AndAlso Not PrevBinValue Is Nothing Then
					BinV.Status = PrevBinValue.Status
				Else
					PrevBinValue = BinV
				End If
				' sw starts False, so the first On record opens a new segment that begins at its
				' position.
				If Not sw = BinV.Status Then
					TmpCounter += 1
					TeilSpur = New TLGinfo.TeilSpur
					TeilSpur.Zeitpunkt = BinV.Datum
					TeilSpur.Counter = TmpCounter
					TeilSpur.Status = If(BinV.Status, SpurStatus.Ein, SpurStatus.Aus)
					TeilSpur.Fahrspur.Add(BinV.Position)

					ParentTSK.Fahrspur.Add(TeilSpur)
					sw = BinV.Status

					If sw Then
						SwPoint = New TLGinfo.StatusWechselPunkt(BinV.Position, BinV.Datum)
						ParentTSK.StatusEinPunkte.Add(SwPoint)
					Else
						' An Off closes only the latest On point, and only once.
						If Not SwPoint Is Nothing Then
							If SwPoint.AusZeitpunkt Is Nothing Then
								SwPoint.AusZeitpunkt = BinV.Datum
							End If
						End If
					End If

				End If
				' Records without counter values are dropped from the stored list.
				If BinV.Values.Count > 0 Then
					xTLG.BinValues.Add(BinV)
				End If
			Loop
			If ParentTSK.ZeitenErkannt = False Then
				If Not PrevBinValue Is Nothing Then
					' The end time comes from the last status-bearing record, not necessarily the
					' last record read.
					ParentTSK.ArbeitsEnde = PrevBinValue.Datum
				End If
				If ParentTSK.ArbeitsBeginn.HasValue AndAlso ParentTSK.ArbeitsEnde.HasValue Then ParentTSK.Sekunden = CInt(DateDiff(DateInterval.Second, ParentTSK.ArbeitsBeginn.Value, ParentTSK.ArbeitsEnde.Value))
			End If

			ParentTSK.BinValues.AddRange(xTLG.BinValues)
		End Sub

		Private LastSchlag As Schlag = Nothing

		''' <summary>
		''' Checks the cached last field first, then the tracking fields in order; the first
		''' containing field wins. When none matches, the cache is cleared and the fallback field is
		''' used.
		''' </summary>
		Private Sub PunktPrüfen(BV As TLGinfo.BinValue)
			BV.Geprüft = True
			If Not LastSchlag Is Nothing AndAlso LastSchlag.GeoDaten.PointInArea(BV.Position, False) Then
				BV.Schlag = LastSchlag
			Else
				For i As Integer = 0 To DModell.Grunddaten.Schlaege.TrackingSchlaege.Count - 1
					Dim Sl As Schlag = DModell.Grunddaten.Schlaege.TrackingSchlaege(i)
					If Sl.GeoDaten.PointInArea(BV.Position, False) Then
						BV.Schlag = Sl
						LastSchlag = Sl
						Return
					End If
				Next
				LastSchlag = Nothing
				BV.Schlag = Parent.UnbekannterSchlag
			End If
		End Sub

		''' <summary>
		''' A relevant device gets one zero entry for each identifier in DDIs; the same shape serves
		''' as baseline store and as per-field totals in MengenMAP.
		''' </summary>
		Private Function CreateLastValuesList() As Dictionary(Of DVCinfo, Dictionary(Of String, Integer))
			Dim x As New Dictionary(Of DVCinfo, Dictionary(Of String, Integer))
			For Each DVC As DVCinfo In Parent.Maschinen.Values
				If DVC.IstRelevant = True Then
					Dim MXX As New Dictionary(Of String, Integer)
					x(DVC) = MXX
					For Each s As String In DDIs
						MXX(s) = 0
					Next
				End If
			Next
			Return x
		End Function
#End Region

	End Class
End Namespace
