' View model of the plant edit dialog. It holds the current plot with its local varieties and the
' selected portal field with a list of that field's varieties, and it links local to portal
' varieties through SmartKey. The dialog's command handlers call the four On… methods. Each method
' first checks the selections it needs and then asks for confirmation. OnProFluraDelete clears a
' local variety's SmartKey, and OnSmartSprayAttach sets it to the selected portal variety's Id.
Imports System.Windows.Data

Namespace TorveTra
Public Class VmAnlageEdit
    Inherits ViewModelMaster

    Public Property AktuellerSchlag As Datenmodel.GrundDaten.Schlaege.Schlag

    ''' <summary>
    ''' A new VmSchlagPF is built on every read, so state stored on it is lost, but it shares this
    ''' object's SortenListe instance.
    ''' </summary>
    Public ReadOnly Property SchlagPF As VmSchlagPF
        Get

            Dim result As New VmSchlagPF(Nothing)

            result.Daten = AktuellerSchlag
            result.SatzListe = SortenListe

            Return result

        End Get
    End Property

    Public Property SortenListe As New ObjectModel.ObservableCollection(Of VmSatzPF)
    ''' <summary>
    ''' Built from the SortenListe instance present at construction; assigning a new SortenListe
    ''' later does not update this view.
    ''' </summary>
    Public Property SortenView As New ListCollectionView(SortenListe)

    Public Property CeresSchlaege As New ObjectModel.ObservableCollection(Of VmSmSpField)
    Public Property CeresSorten As New ObjectModel.ObservableCollection(Of VmSmSpSatz)

    Private _AktuellerCeresSchlag As VmSmSpField
    Public Property AktuellerCeresSchlag As VmSmSpField
        Get
            Return _AktuellerCeresSchlag
        End Get
        Set(value As VmSmSpField)
            ' The setter reads AktuellerSchlag and value.Sorten, so both must be set before a
            ' field is assigned.
            _AktuellerCeresSchlag = value

            ' Wenn Kennung vorhanden
            If AktuellerSchlag.SmartKey = _AktuellerCeresSchlag.Daten.Id Then
                AktuellerSchlag.SmartKey = _AktuellerCeresSchlag.Daten.Id       ' Den Kennung neu setzen, sonst meckert die Logik
            End If

            ' CeresSorten is refilled on every assignment with the Clone of each of the new
            ' field's varieties.
            CeresSorten.Clear()
            For Each sorte In value.Sorten
                CeresSorten.Add(sorte.Clone)
            Next
        End Set
    End Property

    Public Property AktuellePFSorte As VmSatzPF
    Public Property AktuelleCeresSoerte As VmSmSpSatz

    Public Sub OnProFluraDelete()
        If AktuellePFSorte Is Nothing Then
            MsgBox("Gewünschte Sorte wählen!", MsgBoxStyle.Information, "ProFlura")
            Return
        End If
        Dim result As MsgBoxResult = MsgBox("Zuordnung entfernen?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "ProFlura")
        ' Only the link to the portal is removed; the variety stays in SortenListe.
        If result = MsgBoxResult.Yes Then AktuellePFSorte.SmartKey = Nothing
    End Sub

    Public Sub OnSmartSprayDelete()
        If AktuelleCeresSoerte Is Nothing Then
            MsgBox("Gewünschte Sorte wählen!", MsgBoxStyle.Information, "ProFlura")
            Return
        End If
        ' Nothing as the title leaves the message box with its default caption.
        Dim result As MsgBoxResult = MsgBox("Daten der Sorte '" & AktuelleCeresSoerte.Daten.Name & "' im Portal löschen?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, Nothing)
        If result = MsgBoxResult.Yes Then

        End If
    End Sub

    Public Sub OnProFluraAttach()
        ' Both the portal field and the local variety must be selected, because the variety is
        ' read below.
        If AktuellerCeresSchlag Is Nothing Then
            MsgBox("Bitte gewünschtes Feld im Portal wählen!", MsgBoxStyle.Information, "ProFlura")
        ElseIf AktuellePFSorte Is Nothing Then
            MsgBox("Gewünschte Sorte wählen!", MsgBoxStyle.Information, "ProFlura")
        Else
            Dim result As MsgBoxResult = MsgBox("Daten der Sorte '" & AktuellePFSorte.Daten.Name & "' neu im Portal anlegen?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "ProFlura")
            If result = MsgBoxResult.Yes Then

            End If
        End If

    End Sub

    Public Sub OnSmartSprayAttach()
        ' Both the local and the portal variety must be selected, because both are read below.
        If AktuellePFSorte Is Nothing OrElse AktuelleCeresSoerte Is Nothing Then
            MsgBox("Gewünschte Sorte wählen!", MsgBoxStyle.Information, "ProFlura")
        Else
            ' Example: portal variety "A" and local variety "B" produce a prompt with "A" on one
            ' line, a blank line, then "B".
            Dim result As MsgBoxResult = MsgBox("Daten der Portalsorte '" & AktuelleCeresSoerte.Daten.Name & "'" &
                                      vbNewLine & vbNewLine &
                                      "der lokalen Sorte '" & AktuellePFSorte.Daten.Name & "' zuordnen?", MsgBoxStyle.Question + MsgBoxStyle.YesNo)
            ' The local variety's SmartKey receives the selected portal variety's Id.
            If result = MsgBoxResult.Yes Then AktuellePFSorte.SmartKey = AktuelleCeresSoerte.Daten.Id
        End If

    End Sub


End Class
End Namespace
