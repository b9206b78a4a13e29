' Reads a soil-sample analysis file, picks a matching reader, lets the user check the results and
' saves them once confirmed. DateiLesen(Reload) asks for a file if Datei is blank, calls Einlesen
' only while Ergebnisse is Nothing, and then passes the results to ErgebnisseZeigen. Einlesen
' reads the header row and then chooses between a lab-specific reader from LaborErmitteln and the
' column-mapping import. When the user asks for a reload in the results window, the whole chain
' starts again with Reload set, which clears Ergebnisse and skips detection. Datum is checked
' through IDataErrorInfo, and that check feeds DatenOK.
Imports Datenmodel
Namespace Bodenproben
Public Class BodenProbenErkennen
	Inherits ViewModelMaster
	Implements System.ComponentModel.IDataErrorInfo

	''' <summary>
	''' Path of the file being read. If it is blank, DateiLesen(Reload) asks for one with a file
	''' dialog.
	''' </summary>
	Friend Datei As String

	' Held as Object so the class loads where WPF is missing; it is a Window.
	Friend ParentWindow As Object

	''' <summary>
	''' Results of the last read. DateiLesen only reads again while this is Nothing, and
	''' ErgebnisseZeigen shows and saves whatever it holds.
	''' </summary>
	Private Ergebnisse As IBodenProbenErgebnis = Nothing

	''' <summary>
	''' Only the label "valnonia" is handled, in any case. Because Ergebnisse is already set, the call
	''' below skips header detection.
	''' </summary>
	Public Sub DateiLesen(Datei As String, Labor As String)
		Me.Datei = Datei
		' Any other label matches no case, so only Datei is set and nothing is read or shown.
		Select Case Labor.ToLower
			Case "valnonia"
				Dim x As New ValnoniaCSV
				x.Verarbeiten(Datei, 0)
				Ergebnisse = x
				DateiLesen(False)

		End Select

	End Sub

    Public Sub DateiLesen(Reload As Boolean)
		' Clearing the results forces Einlesen to run again, and passing Reload on makes it skip
		' lab detection.
		If Reload = True Then Ergebnisse = Nothing

        ' If the user cancels the dialog, Datei stays blank and nothing further happens.
        If String.IsNullOrWhiteSpace(Datei) = True Then
            Dim ofd As New System.Windows.Forms.OpenFileDialog
            ofd.Filter = "Analysedaten|*.csv|Alle|*.*"

            If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
                Datei = ofd.FileName
            End If
        End If

        If String.IsNullOrWhiteSpace(Datei) = False Then

			If Ergebnisse Is Nothing Then Einlesen(Reload)
			' Einlesen can leave Ergebnisse as Nothing, for example with an empty file or a
			' dismissed column mapping, so it is tested again here.
			If Ergebnisse IsNot Nothing Then ErgebnisseZeigen()

		End If
	End Sub

	''' <summary>
	''' Recognises the lab from the file's header row and reads the file with that lab's reader; an
	''' unknown header (or a reload) goes to the universal import, where the user maps the columns.
	''' </summary>
	Friend Sub Einlesen(Reload As Boolean)

				' Reads semicolon-separated fields, honours quotes and decodes with the platform
				' default encoding.
				Using Lesen As New Microsoft.VisualBasic.FileIO.TextFieldParser(Datei, System.Text.Encoding.Default)
					With Lesen
						.HasFieldsEnclosedInQuotes = True
						.SetDelimiters(";")

						' Only the first row is read here. The chosen reader opens the file again
						' by its path.
						Dim Header As String() = .ReadFields
						.Close()
						' An empty file has no header row and nothing to import.
						If Header Is Nothing Then Exit Sub

						Dim l As BodenprobenMaster = Nothing
						If Reload = False Then l = LaborErmitteln(Header)

						' A file with no recognised layout, and the layout that LaborErmitteln
						' maps to LaborUniversal, both end up in the column-mapping import.
						If l Is Nothing OrElse TypeOf l Is LaborUniversal Then

							Dim vbu As New VmBuUniversal

							Dim vmm As New VmBuUniversal()
							vmm.DateiName = Datei
							vmm.DateiAuswerten()
							' Ergebnisse is set only when Show returns True, so a dismissed
							' mapping leaves nothing to show.
							If vmm.Show Then
								Ergebnisse = vmm
							End If
						Else
							' The detected reader parses the file itself and then serves as the
							' result.
							l.Verarbeiten(Datei, 0)
							Ergebnisse = l
						End If

					End With

				End Using
	End Sub

	''' <summary>
	''' Shows the read results for checking and saves them once confirmed.
	''' </summary>
	Private Sub ErgebnisseZeigen()
            If Ergebnisse IsNot Nothing Then
                ' Valnonia results get their own window, which offers no reload. All other results
                ' use fwpProbenImport.
                If TypeOf Ergebnisse Is ValnoniaCSV Then
                    Dim br As New fwpBolpaImport
                    br.Owner = ParentWindow
                    br.DataContext = Ergebnisse

                    ' ShowDialog returns a nullable Boolean, so only an explicit confirmation
                    ' saves. A closed or cancelled dialog does not save.
                    If br.ShowDialog = True Then
                        Ergebnisse.Speichern()
                    End If

                Else


                    Dim zz As New fwpProbenImport
                    zz.Owner = ParentWindow
                    zz.DataContext = Ergebnisse

                    If zz.ShowDialog = True Then
                        Ergebnisse.Speichern()
                    End If

                    ' The reload flag is checked whether or not the user confirmed.
                    ' DateiLesen(True) then reruns the import through column mapping and shows
                    ' this window again.
                    If zz.Reload Then DateiLesen(True)
                End If
            End If
	End Sub

	''' <summary>The results read by Einlesen, Nothing before.</summary>
	Friend ReadOnly Property Ergebnis As IBodenProbenErgebnis
		Get
			Return Ergebnisse
		End Get
	End Property

	''' <summary>
	''' Compares header cells by position and case-sensitively, layout by layout, and the first
	''' match wins. For example, a row starting "Jahr;Auftrag vom;AuftragsNr" yields ValnoniaCSV.
	''' Cells are indexed directly, so a header that starts like a layout must have as many cells as
	''' that layout checks. The Lehle check skips the third cell.
	''' </summary>
	Friend Function LaborErmitteln(Headers As String()) As BodenprobenMaster
		Dim l As BodenprobenMaster = Nothing

		' Lehle
		If Headers(0) = "labornummer" AndAlso
			Headers(1) = "schlag" AndAlso
			Headers(3) = "bezeichnung" AndAlso
			Headers(4) = "nutzung" AndAlso
			Headers(5) = "bodenart" AndAlso
			Headers(6) = "koernung" AndAlso
			Headers(7) = "phwert" AndAlso
			Headers(8) = "kalkstufe" Then
			l = New LaborLehle


		ElseIf Headers(0) = "Betrnr" AndAlso
			Headers(1) = "Gpsnr" AndAlso
			Headers(2) = "Schlag" AndAlso
			Headers(3) = "Schlagnr" AndAlso
			Headers(4) = "Pndatum" AndAlso
			Headers(5) = "Lufa" AndAlso
			Headers(6) = "Methode" AndAlso
			Headers(7) = "Nutzung" Then
			l = New LaborUniversal

		ElseIf Headers(0) = "ORDERS_ORDERS_NO" AndAlso
			Headers(1) = "Tagebuchnummer" AndAlso
			Headers(2) = "ORDERS_ENT_ON" AndAlso
			Headers(3) = "ORDERS_SAMPLING_ON" AndAlso
			Headers(4) = "COMPANY" AndAlso
			Headers(5) = "STREET1" AndAlso
			Headers(6) = "ZIP" AndAlso
			Headers(7) = "CITY" Then
			l = New LLHessen


		ElseIf Headers(0) = "Datum" AndAlso
			Headers(1) = "Nr" AndAlso
			Headers(2) = "bez1" AndAlso
			Headers(3) = "bez2" AndAlso
			Headers(4) = "Nutzung" AndAlso
			Headers(5) = "Bodenart" AndAlso
			Headers(6) = "org" AndAlso
			Headers(7) = "phos" Then
			l = New LaborGeier

		ElseIf Headers(0) = "Labornr." AndAlso
			Headers(1) = "Gemarkung" AndAlso
			Headers(2) = "Bezeichnung" AndAlso
			Headers(3) = "Nutzung" AndAlso
			Headers(4) = "Bodenart" AndAlso
			Headers(5) = "" AndAlso
			Headers(6) = "P2O5" AndAlso
			Headers(7) = "P-Klasse" Then
			l = New LaborScheich

		ElseIf Headers(0) = "Kundennummer" AndAlso
			Headers(1) = "Schlag-Nr. BUD" AndAlso
			Headers(2) = "Schlag-Nr." AndAlso
			Headers(3) = "Schlagbezeichnung" AndAlso
			Headers(4) = "Auftrag Nr." AndAlso
			Headers(5) = "Auftragsdatum" AndAlso
			Headers(6) = "Befunddatum" AndAlso
			Headers(7) = "Probennummer" Then
			l = New LufaNW

		ElseIf Headers(0) = "EU-Nr" AndAlso
			Headers(1) = "Kunden-Nr" AndAlso
			Headers(2) = "Ort" AndAlso
			Headers(3) = "BARCODE" AndAlso
			Headers(4) = "Probe-Nr" AndAlso
			Headers(5) = "Schlagbez" AndAlso
			Headers(6) = "Auf-dat" AndAlso
			Headers(7) = "Befunddat" Then
			l = New AgroLab

		ElseIf Headers(0) = "Jahr" AndAlso
			Headers(1) = "Auftrag vom" AndAlso
			Headers(2) = "AuftragsNr" AndAlso
			Headers(3) = "Probenahme" AndAlso
			Headers(4) = "Nmin-Analyse am" AndAlso
			Headers(5) = "PK-Analyse am" AndAlso
			Headers(6) = "Nmin-Nr" AndAlso
			Headers(7) = "PK-Nr. 1" Then
			l = New ValnoniaCSV
		Else
			' Fallback: any header containing "0-30cm", in any case, is taken as a Valnonia file.
			For Each s In Headers
				If s.ToLower.Contains("0-30cm") Then
					l = New ValnoniaCSV
					Exit For
				End If
			Next
		End If


		' Nothing when no layout and no "0-30cm" cell matched.
		Return l
	End Function

	Public Property Datum As Date?

    ''' <summary>
    ''' Only Datum is validated. As a side effect the check sets bDatum and raises DatenOK, so
    ''' DatenOK follows whatever the view last validated.
    ''' </summary>
    Public ReadOnly Property Item(columnName As String) As String Implements System.ComponentModel.IDataErrorInfo.Item
        Get
            Dim s As String = ""
            Select Case columnName
                Case "Datum"

                    If Me.Datum.HasValue = False Then
                        s = "Datum wählen"
                        bDatum = False
                    Else
                        bDatum = True
                    End If

            End Select

            OnPropertyChanged("DatenOK")

            Return s
        End Get
    End Property
	''' <summary>
	''' False until the view first validates Datum with a value.
	''' </summary>
	Private bDatum As Boolean


	Public ReadOnly Property DatenOK As Boolean
		Get

			Return bDatum
		End Get
	End Property


    ''' <summary>
    ''' No object-level error is ever reported.
    ''' </summary>
    Public ReadOnly Property [Error] As String Implements System.ComponentModel.IDataErrorInfo.Error
		Get
			Return ""
		End Get
	End Property


End Class
End Namespace
