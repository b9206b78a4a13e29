' Decodes an ISO 11783 NAME held as a hex string and holds plain data for ISOXML device elements.
' DVC stores a device's identity, its ClientName and dictionaries of its DET, DPD and DVP child
' objects. Reading AktuelleTätigkeit runs ClientName through NummerAsByte into
' ReadWorkingsetMastername, then turns the decoded function code into a German activity label.
' ClientName must hold at least 16 hex digits before that property is read. DPD, DVP, DPT, DLT and
' PDT are property-only holders whose Parent or key fields tie them back to a device.
Imports DordetecLib.GISDatenklasse_NEU

Imports ImExport.ISOXML.Lesen
Imports ImExport.ISOXML.Klassen

Imports System.Collections.Generic


Imports System
Imports DordetecLib
Imports System.Drawing
Imports ImExport.ISOXML.Export
Imports ImExport.ISOXML.Import
Imports ImExport.ISOXML.Element

' -------------------------------------------------------------------------------------
'	ISO11783_DVC  –  Parser Unterordner instanceId des aktuellen Mastername 
' -------------------------------------------------------------------------------------

Namespace ISOXML.Element

#Region "Choice"

Public Class DVC : Inherits ViewModelMaster

	Property Id As String
	Property SerialNumber As String

	Property ClientName() As String

	Property Name As String
	Property StrukturLabel As String
	Property DevListe As List(Of String) = New List(Of String)
	Property Hersteller As String

	''' <summary>
	''' The three dictionaries start out empty, so callers can add entries without first checking
	''' them for Nothing; keys are strings chosen by the caller.
	''' </summary>
	Property DETs As Dictionary(Of String, DET) = New Dictionary(Of String, DET)
	Property DPDs As Dictionary(Of String, DPD) = New Dictionary(Of String, DPD)
	Property DVPs As Dictionary(Of String, DVP) = New Dictionary(Of String, DVP)


	''' <summary>
	''' One instance is created on the first decode and reused afterwards, so each decode overwrites
	''' the fields of any object returned earlier.
	''' </summary>
	Private workingSetMasterName As WorkingsetMasterName = Nothing	'<- cache the result

	'Eine einfache Methode, um zu detektieren, ob eine Maschine oder ein Anbaugerät
	'eine ISO11783-Arbeitszykluslogik eingebaut hat.
	'https://www.isobus.net/isobus/attachment/AEF_TC_ALLG_5_Funktionsinstanzen_V2_2_de-1/

	'ISO 11783 TRACTOR ECU BELEGUNG
	'https://www.isobus.net/isobus/attachment/TraktorECU_Belegung-pdf/
	

	' - Tätigkeit ermitteln (aus Mastername)
	Public ReadOnly Property AktuelleTätigkeit
		Get
			' Throws if ClientName is Nothing, shorter than 16 characters or not hex; function
			' codes outside 1–18 produce "?".
			Return AktuelleTätigkeitErmitteln(ReadWorkingsetMastername(NummerAsByte()).Funktion)
		End Get
	End Property

	''' <summary>
	''' Expects at least 8 bytes with byte 0 as the least significant byte, which is the order
	''' NummerAsByte produces; the bit numbers below count from 1 at the lowest bit of the 64-bit
	''' value.
	''' </summary>
	Public Function ReadWorkingsetMastername(array As Byte()) As WorkingsetMasterName

		If workingSetMasterName Is Nothing Then
			workingSetMasterName = New WorkingsetMasterName()
		End If

		' Bit 64
		workingSetMasterName.SelfConfigurable = CInt((array(7) And &HFF And &H80) = &H80)

		' Bit 61-63
		workingSetMasterName.IndustryGroup = ((array(7) And &HFF) >> 4) And &H7

		' Bit 50-56
		workingSetMasterName.DeviceClass = (array(6) And &HFF) >> 1

		' Bit 57-60
		workingSetMasterName.DeviveClassInstance = ((array(7) And &HFF) And &HF)

		' Bit 22-32
		workingSetMasterName.ManufacturerCode = ((array(3) And &HFF) << 3) Or ((array(2) And &HFF) >> 5)

		' Bit 41-48
		workingSetMasterName.Funktion = ((array(5) And &HFF) << 0)

		' Bit 36-40
		workingSetMasterName.FunktionInstance = ((array(4) And &HFF) >> 3)

		' Bit 33-35
		workingSetMasterName.EcuInstance = ((array(4) And &HFF) And &H7)

		' Bit 1-21
		workingSetMasterName.SerialNo = ((array(2) And &HFF And &H1F) << 16) Or ((array(1) And &HFF) << 8 Or (array(0) And &HFF))

		Return workingSetMasterName
	End Function

	''' <summary>
	''' Labels come from a fixed table for codes 1 to 18.
	''' </summary>
	Private Function AktuelleTätigkeitErmitteln(val As Integer) As String
		Select Case val
			'https://www.dlg.org/
			'oder
			'https://www.ktbl.de/themen/digitalisierung-in-der-landwirtschaft/neue-ktbl-broschuere-machine-operations-using-isobus-functions
			'DLG-Klassifizierung: https://www.dlg.org/fileadmin/downloads/special_topics/iso11783-taxonomy.pdf
			Case 1
				Return "Düngung"
			Case 2
				Return "Bestellung"
			Case 3
				Return "Pflanzenschutz"
			Case 4
				Return "Bodenbearbeitung"
			Case 5
				Return "Ballen pressen"
			Case 6
				Return "Mähen"
			Case 7
				Return "Wickeln"
			Case 8
				Return "Ernten"
			Case 9
				Return "Futterernte"
			Case 10
				Return "Transport"
			Case 11
				Return "Schwaden"
			Case 12
				Return "Gülle-/Mistausbringung"
			Case 13
				Return "Selbstladender Wagen"
			Case 14
				Return "Zetten"
			Case 15
				Return "Messen"
			Case 16
				Return "Bewässerung"
			Case 17
				Return "Füttern/Mischen"
			Case 18
				Return "Mulchen"
			Case Else
				Return "?"
		End Select
	End Function

	''' <summary>
	''' The parameter has no declared type, so it is compared as an Object against the integer
	''' cases; language is fixed to "DE" just above.
	''' </summary>
	Private Function DeviceTypKlarname(DeviceClass)

		Dim language As String = "DE"

		If language = "DE" Then
			Select Case DeviceClass
				Case 1
					Return "Traktor"
				Case 2
					Return "Grundbodenbearbeitung"
				Case 3
					Return "Sekundärbodenbearbeitung"
				Case 4
					Return "Pflanz-/Sämaschine"
				Case 5
					Return "Düngerstreuer"
				Case 6
					Return "Pflanzenschutzgerät"
				Case 7
					Return "Erntemaschine"
				Case 8
					Return "Roder"
				Case 9
					Return "Futtererntemaschine"
				Case 10
					Return "Bewässerung"
				Case 11
					Return "Transport"
				Case 12
					Return "Hofarbeiten"
				Case 13
					Return "Angetriebenes Nebenagregat"
				Case 14
					Return "Sonderkulturen"
				Case 15
					Return "Komunalarbeiten"
				Case 17
					Return "Sensorsystem"
				Case 19
					Return "Holzerntemaschine"
				Case 20
					Return "Rückemaschine"
				Case 21
					Return "Holzlader"
				Case 22
					Return "Holzverarbeitungsmaschinen"
				Case 23
					Return "Mulchgerät"
				Case 25
					Return "Gülletechnik"
				Case 26
					Return "Feeder / Mixer"
				' Codes with no case of their own, such as 0, 16, 18, 24 or anything above 26,
				' land here.
				Case Else
					Return "Sonstiges"
			End Select
		Else
			' Stays "unknown" for any code without a case, for example 16 or values above 26.
			Dim DeviceClassKlarname As String = "unknown"

			' Derzeit sind Gerätetypen als Wert 0-26 und 128-254 zugelassen. Standardcodierung
			' wird durch Tabelle A.2 von ISO 11783-10 festgelegt.
			' Jede Gerätekategorie muss seine Instanz umfassen. Die Kombination DeviceClass
			' und DeviceClassInstance muss zwischen allen gleichen ECUs eindeutig sein.

			' sieh auch: https://www.isobus.net/isobus/attachment/AEF_TC_ALLG_5_Funktionsinstanzen_V2_0_de/

			Select Case DeviceClass
				Case 0
					DeviceClassKlarname = "Non-specific System"
				Case 1
					DeviceClassKlarname = "Tractor"
				Case 2
					DeviceClassKlarname = "Primary Soil Tillage"
				Case 3
					DeviceClassKlarname = "Secundary Soil Tillage"
				Case 4
					DeviceClassKlarname = "Planters / Seeders"
				Case 5
					DeviceClassKlarname = "Fertilizer"
				Case 6
					DeviceClassKlarname = "Sprayers"
				Case 7
					DeviceClassKlarname = "Harvesters"
				Case 8
					DeviceClassKlarname = "Root Harvesters"
				Case 9
					DeviceClassKlarname = "Forage Harvesters"
				Case 10
					DeviceClassKlarname = "Irrigation"
				Case 11
					DeviceClassKlarname = "Transport / Trailers"
				Case 12
					DeviceClassKlarname = "Farmyard Work"
				Case 13
					DeviceClassKlarname = "Powered Auxiliary Units"
				Case 14
					DeviceClassKlarname = "Special Crops"
				Case 15
					DeviceClassKlarname = "Municipal Work"
				Case 17
					DeviceClassKlarname = "Sensor System"
				Case 18
					DeviceClassKlarname = "Reserved for Future Assignment"
				Case 19
					DeviceClassKlarname = "Timber Harvester"
				Case 20
					DeviceClassKlarname = "Forwarders"
				Case 21
					DeviceClassKlarname = "Timber loaders"
				Case 22
					DeviceClassKlarname = "Timber Processing Machines"
				Case 23
					DeviceClassKlarname = "Mulchers"
				Case 24
					DeviceClassKlarname = "Utility Vehicles"
				Case 25
					DeviceClassKlarname = "Slurry Applicators"
				Case 26
					DeviceClassKlarname = "Feeder / Mixer"
			End Select

			Return DeviceClassKlarname
		End If


	End Function

	''' <summary>
	''' Reads ClientName as 16 hex digits, most significant first, and reverses the order of the
	''' pairs. For "0123456789ABCDEF", i = 7 takes "EF" into result(0) and i = 0 takes "01" into
	''' result(7). Characters after the sixteenth are ignored.
	''' </summary>
	Private Function NummerAsByte() As Byte()
		Dim result As Byte() = New Byte(7) {}

		For i = 7 To 0 Step -1
			result(7 - i) = Convert.ToByte(Me.ClientName.Substring(i * 2, 2), 16)
		Next

		Return result
	End Function

End Class

''' <summary>
''' Its DVPobjektId refers to a value presentation, and the DVP property can hold that presentation
''' once it is resolved.
''' </summary>
Public Class DPD

	Property Parent As DVCinfo

	Property Device As String

	Property Id As Integer
	Property DDI As String
	Property TriggerMethodes As Integer
	Property Name As String
	Property DVPobjektId As Integer
	Property DVP As DVP

End Class

Public Class DVP

	Property Parent As DVCinfo

	Property Id As Integer
	''' <summary>
	''' Offset and Scale are kept as read; the arithmetic that applies them is done by the code that
	''' uses this object.
	''' </summary>
	Property Offset As Double
	Property Scale As Double
	Property Digits As Byte
	Property UnitName As String

End Class

Public Class DPT

	Property Parent As DVCinfo

	Property DDI As String
	Property Value As Long
	Property Name As String
	Property ObjectId As UInt16

	''' <summary>
	''' This is a string, while DPD stores the same kind of reference as an Integer, so matching the
	''' two needs a conversion.
	''' </summary>
	Property DVPobjektId As String

End Class

Public Class DLT

	Property DDI As String									'<- ddi="0028"
	Property Method As Byte									'<- Measuring methode		
	Property DistanceInterval As Integer		'<- count of millimeters
	Property TimeInterval As Integer				'<- times in milliseconds
	Property VPNIdRef As String
	Property PGN As Integer

End Class

Public Class PDT

	Property Key As String
	Property Name As String
	Property PGPkey As String
	Property VPNkey As String
	Property ProduktType As Integer = 1	'<- Value = 1, Typ '11 = Fertilizer

End Class

#End Region
End Namespace
