' Imports plots from a Flächenverzeichnis.xml file into the data model. Assigning Datei finds that
' file in the directory of the given path, or asks for it through a file dialog, and then runs
' OnImport. OnImport streams the XML with an XmlReader and remembers the last element name and a
' mode set by the nutzungaj, nutzungvj and schlag elements, so each text node is read in context.
' Year, area and crop codes are gathered into local variables, and each plot number then looks up
' its plot, applies those values and saves the plot before it. Jahr must be set before Datei,
' because the import runs inside the setter.
Imports System.Windows.Forms
Imports System.Xml
Imports Datenmodel
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Kulturen
Imports Datenmodel.Stuff

Namespace Invekos
Public Class POST_NRWxml
    Inherits ViewModelMaster

    ''' <summary>
    ''' Year used to build the import key and for the fallback search of plots. The year written to
    ''' each plot comes from the file's antragsjahr instead.
    ''' </summary>
    Property Jahr As Integer
    Property Datei As String
        Get
            Return _Datei
        End Get
        Set(value As String)
            _Datei = value

            ' Only the directory of the given path is used. The file itself is replaced by
            ' Flächenverzeichnis.xml in that directory.
            Dim D As String = System.IO.Path.GetDirectoryName(_Datei)
            Dim F As String = IO.Path.Combine(D, "Flächenverzeichnis.xml")
            If Not IO.File.Exists(F) Then
                Dim D1 As New OpenFileDialog
                With D1
                    .Filter = "Flächenverzeichnis.xml" & "|Flächenverzeichnis.xml"
                    .FilterIndex = 0
                    If .ShowDialog = DialogResult.OK Then
                        _Datei = .FileName
                    Else

                        ' Cancelling leaves _Datei at the assigned path and skips the import.
                        Exit Property
                    End If
                End With
            Else
                _Datei = F
            End If

            OnImport()

        End Set
    End Property
    Private _Datei As String

    Enum SuchMode
        Antragsjahr
        Vorjahr
        Schlag
    End Enum

    Sub OnImport()

        ' The number of farms in the list, not a farm id, goes into each plot's import key.
        Dim Betriebnr As Integer = DModell.Grunddaten.Betriebe.BetriebsListe.Count

        Using Reader As XmlReader = Xml.XmlReader.Create(_Datei)
        Dim LastName As String = ""

        Dim AktSchlag As Schlaege.Schlag = Nothing
        Dim AKultur As Kultur = Nothing
        Dim VKultur As Kultur = Nothing
        Dim St As Integer = 0

        ' The crop element VV is the default main and previous crop when codes are missing, and it
        ' is the starting VorVorkultur of each plot.
        Dim VV As DatenElemetMaster = DModell.Grunddaten.Kulturen.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kultur, 219, Nothing).Value)


        ' Modus starts at Antragsjahr, the enum's first value, until a mode element appears.
        Dim Modus As SuchMode
        Dim AJahr As Integer
        Dim Fl As Double

        Do While Reader.Read

            Select Case Reader.NodeType
                Case XmlNodeType.Element

                    Select Case Reader.Name

                        Case "nutzungaj"
                            Modus = SuchMode.Antragsjahr
                        Case "nutzungvj"
                            Modus = SuchMode.Vorjahr
                        Case "schlag"
                            Modus = SuchMode.Schlag

                    End Select

                    ' Every element name is remembered so the next text node can be routed by it.
                    ' End elements do not clear it.
                    LastName = Reader.Name
                Case XmlNodeType.Text
                    Select Case False

                        Case Else
                            Select Case LastName
                                Case "feldblocknr"
                                Case "antragsjahr"
                                    ' The text is converted implicitly to Integer, so non-numeric
                                    ' text throws.
                                    AJahr = Reader.Value
                                Case "feldblock"
                                Case "nettoflaechevj", "nettoflaeche"
                                    ' The area is divided by 10000, so 25000 becomes 2.5. The
                                    ' latest value read is applied at the next plot number.
                                    Fl = Reader.Value / 10000

                                Case "schlag/bezeichnung", "bezeichnung"
                                    ' The name goes to whichever plot is current when this text is
                                    ' read.
                                    If Modus = SuchMode.Schlag AndAlso AktSchlag IsNot Nothing Then AktSchlag.Name = Reader.Value
                                Case "schlag/nummer", "nummer"
                                    'Schlagnummer
                                    If Modus = SuchMode.Schlag Then
                                        ' A plot is saved only when the next plot number arrives,
                                        ' because its name may still follow its number.
                                        If AktSchlag IsNot Nothing Then AktSchlag.Speichern(True, True, Nothing)
                                        ' The plot is looked up first by the generated import key,
                                        ' then by plot number, year and current farm.
                                        AktSchlag = DModell.Grunddaten.Schlaege.GetElement(Datenmodel.Stuff.KeyFunktionen.ImportGuid(Jahr, "", Reader.Value, Betriebnr, KeyFunktionen.UUIDArt.Schlag))
                                        If AktSchlag Is Nothing Then
                                            AktSchlag = DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(S) S.Erntejahr = Me.Jahr AndAlso S.SchlagNr = Reader.Value AndAlso S.Betrieb Is DModell.AktuellerBetrieb).FirstOrDefault
                                        End If

                                        ' Values gathered before the number, such as AJahr, Fl and
                                        ' the crops, are applied here, so the file must list them
                                        ' ahead of the number.
                                        If AktSchlag IsNot Nothing Then
                                            AktSchlag.Durchwurzelungstiefe = DModell.AktuelleSettings.Durchwurzelungstiefe
                                            AktSchlag.Bodenwertzahl = 45
                                            AktSchlag.Humusgehalt = DModell.AktuelleSettings.HumusAckerland
                                            AktSchlag.Erntejahr = AJahr
                                            AktSchlag.Flaeche = Fl
                                            AktSchlag.SchlagNr = Reader.Value
                                            AktSchlag.VorVorkultur = VV
                                            If AKultur IsNot Nothing Then
                                                AktSchlag.Hauptkultur = AKultur
                                                AktSchlag.Ertrag = AKultur.Ertrag
                                                ' For a permanent crop with no previous-year crop,
                                                ' the main crop fills both earlier slots. If the
                                                ' previous-year crop is also permanent, it fills
                                                ' both earlier slots; otherwise VorVorkultur stays
                                                ' VV.
                                                If AKultur.Dauerkultur Then
                                                    If VKultur Is Nothing Then
                                                        AktSchlag.Vorkultur = AKultur
                                                        AktSchlag.VorVorkultur = AKultur
                                                    Else
                                                        AktSchlag.Vorkultur = VKultur
                                                        If AktSchlag.Vorkultur.Dauerkultur Then
                                                            AktSchlag.VorVorkultur = VKultur
                                                        End If
                                                    End If
                                                Else
                                                    If VKultur Is Nothing Then
                                                        AktSchlag.Vorkultur = VV
                                                    Else
                                                        AktSchlag.Vorkultur = VKultur
                                                    End If
                                                End If
                                            Else
                                                ' Without a known main crop, VV fills both the main
                                                ' and the previous crop.
                                                AktSchlag.Hauptkultur = VV
                                                AktSchlag.Vorkultur = VV
                                            End If


                                        End If
                                    End If
                                Case "nutzungvj/code", "code"
                                    'Kulturnummer
                                    If Modus <> SuchMode.Schlag Then
                                        If Modus = SuchMode.Antragsjahr Then
                                            ' Resetting first makes an unknown code give Nothing
                                            ' instead of the earlier crop. Otherwise the crops
                                            ' carry over between plots until a new code is read.
                                            AKultur = Nothing
                                            AKultur = DModell.Grunddaten.Kulturen.KulturListe.Values.Where(Function(K) K.AntragsCode = Reader.Value).FirstOrDefault
                                        ElseIf Modus = SuchMode.Vorjahr Then
                                            VKultur = Nothing
                                            VKultur = DModell.Grunddaten.Kulturen.KulturListe.Values.Where(Function(K) K.AntragsCode = Reader.Value).FirstOrDefault
                                        Else

                                        End If

                                    End If


                            End Select

                    End Select
            End Select
        Loop

        ' The last plot has no following number, so it is saved after the loop.
        If AktSchlag IsNot Nothing Then AktSchlag.Speichern(True, True, Nothing)
        End Using


    End Sub


End Class
End Namespace
