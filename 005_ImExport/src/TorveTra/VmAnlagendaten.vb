' Lists the current year's fields that are shown, belong to the current business and have a
' permanent culture or a specific culture group, and links them to the remote fields held in
' SSprayAnlagen. DatenLaden wraps each field and its entries in view models and matches them to
' remote fields and their sorts through SmartKey. OnBefehl then runs the command picked from
' BefehlsListe on AktuellerSchlagPF: edit the link in a dialog, send the field through
' Parent.SSClient, or clear its keys. Every path that changes data ends by calling Speichern on
' the affected records.
Imports System.Collections.ObjectModel
Imports Datenmodel
Imports Datenmodel.GrundDaten
Imports Datenmodel.Stuff

Namespace TorveTra
    Public Class VmAnlagendaten
        Inherits ViewModelMaster

        Private Parent As SmartSpryVerwaltung

        ''' <summary>
        ''' Keeps the owner so commands can reach its SSClient.
        ''' </summary>
        Public Sub New(p As SmartSpryVerwaltung)
            Parent = p
        End Sub

        Public Sub DatenLaden()
            ' The business is compared by reference with Is, so only the very same
            ' AktuellerBetrieb instance matches. A field qualifies by culture category key "O"
            ' together with Dauerkultur, or by belonging to the culture group whose id
            ' KeyFunktionen derives.
            Dim slist = DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(s) s.Anzeigen AndAlso
                                                                                 s.Erntejahr = DModell.AktuellesJahr AndAlso
                                                                                 s.Betrieb Is DModell.AktuellerBetrieb AndAlso
                                                                                 ((s.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "O" AndAlso s.Hauptkultur.Dauerkultur) OrElse
                                                                                  s.Hauptkultur.Kulturgruppe.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kulturgruppe, 70, Nothing)))
            For Each s In slist
                Dim pf As New VmSchlagPF(Me)
                pf.Daten = s
                If s.SatzListe IsNot Nothing Then
                    For Each a In s.SatzListe
                        pf.SatzListe.Add(New VmSatzPF() With {.Daten = a})
                    Next
                End If
                ' Entries are appended to AnlagenListe without clearing it, so a second call adds
                ' the same fields again.
                Me.AnlagenListe.Add(pf)
                ' A field with a SmartKey stays Unbekannt unless a remote field with that Id
                ' exists. SSprayAnlagen must be assigned before this loop runs whenever any field
                ' has a SmartKey.
                If pf.Daten.SmartKey IsNot Nothing Then
                    pf.Unbekannt = True
                    For Each sss In SSprayAnlagen
                        If sss.Daten.Id = pf.Daten.SmartKey Then
                            sss.PFerkannt = True
                            sss.ProFluraID = pf.Daten.SmartKey
                            pf.Unbekannt = False
                            ' Sorts are matched only inside the matched remote field, by comparing
                            ' each entry's SmartKey with the sort Ids.
                            For Each vsp In pf.SatzListe
                                If vsp.SmartKey IsNot Nothing Then
                                    For Each vssp In sss.Sorten
                                        If vssp.Daten.Id = vsp.SmartKey Then
                                            vssp.PFerkannt = True
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Next
                End If
            Next
            ' The command list is built only once, and its texts must match the Case labels in
            ' OnBefehl exactly, or the command does nothing.
            If BefehlsListe Is Nothing Then
                BefehlsListe = New List(Of String)
                BefehlsListe.Add("Schlag komplett in Ceres anlegen")
                BefehlsListe.Add("Schlag abgleichen")
                BefehlsListe.Add("Ceresdaten löschen")
            End If
        End Sub


        Private _AnlagenListe As New List(Of VmSchlagPF)
        Public Property AnlagenListe As List(Of VmSchlagPF)
            Get
                Return _AnlagenListe
            End Get
            Set(ByVal value As List(Of VmSchlagPF))
                _AnlagenListe = value
            End Set
        End Property


        Private _SSprayAnlagen As ObservableCollection(Of VmSmSpField)
        Public Property SSprayAnlagen As ObservableCollection(Of VmSmSpField)
            Get
                Return _SSprayAnlagen
            End Get
            Set(ByVal value As ObservableCollection(Of VmSmSpField))
                _SSprayAnlagen = value
            End Set
        End Property

        Private _AktuellerSchlagPF As VmSchlagPF
        Public Property AktuellerSchlagPF As VmSchlagPF
            Get
                Return _AktuellerSchlagPF
            End Get
            Set(ByVal value As VmSchlagPF)
                _AktuellerSchlagPF = value
            End Set
        End Property

        Private _BefehlsListe As List(Of String)
        Public Property BefehlsListe As List(Of String)
            Get
                Return _BefehlsListe
            End Get
            Set(ByVal value As List(Of String))
                _BefehlsListe = value
            End Set
        End Property

        Private _AktuellerSchlagSmartSpray As VmSmSpField
        Public Property AktuellerSchlagSmartSpray As VmSmSpField
            Get
                Return _AktuellerSchlagSmartSpray
            End Get
            Set(ByVal value As VmSmSpField)
                _AktuellerSchlagSmartSpray = value
            End Set
        End Property

        Public Sub OnSchlagDeleteSmartSpray()
            If MsgBox("Soll der Schlag '" & AktuellerSchlagSmartSpray.Daten.Name & "' mit allen Sorten gelöscht werden?", vbYesNo + MsgBoxStyle.Question, "ProFlura") = MsgBoxResult.Yes Then

            End If
        End Sub

        ''' <summary>
        ''' Every command needs a selected field and does nothing without one.
        ''' </summary>
        Public Sub OnBefehl(value As String)
            Select Case value
                Case "Schlag abgleichen"
                    If AktuellerSchlagPF IsNot Nothing Then
                        Dim vm As New VmAnlageEdit

                        vm.AktuellerSchlag = AktuellerSchlagPF.Daten
                        For Each sa In AktuellerSchlagPF.SatzListe
                            ' The dialog gets the results of Clone for the entries and for the
                            ' remote fields, not the originals.
                            vm.SortenListe.Add(sa.Clone)
                        Next

                        For Each s In SSprayAnlagen
                            Dim c = s.Clone

                            ' Preselects the remote field that was matched to this field's
                            ' SmartKey during DatenLaden. If there are several, the last one wins.
                            If c.PFerkannt AndAlso c.ProFluraID = AktuellerSchlagPF.SmartKey Then
                                vm.AktuellerCeresSchlag = c
                            End If
                            vm.CeresSchlaege.Add(c)
                        Next

                        Dim dlg As New fwpAnlageEdit
                        dlg.DataContext = vm

                        ' Only a result of True sends and saves. False or Nothing leaves
                        ' everything as it was.
                        If dlg.ShowDialog = True Then
                            ' Sends the field held by the dialog's view model, then saves the
                            ' edited field and every sort in the list.
                            Parent.SSClient.SchlagToCeres(vm.SchlagPF)
                            vm.AktuellerSchlag.Speichern()
                            For Each s In vm.SortenListe
                                s.Daten.Speichern()
                            Next
                        End If

                    End If

                Case "Ceresdaten löschen"
                    ' The confirmation is only asked when a field is selected, because AndAlso
                    ' short-circuits.
                    If AktuellerSchlagPF IsNot Nothing AndAlso MsgBox("Alle Zuordnungen löschen" & vbCrLf & vbCrLf & "Sicher?", vbYesNo + MsgBoxStyle.Question, "ProFlura") = MsgBoxResult.Yes Then

                        For Each s In AktuellerSchlagPF.SatzListe
                            If s.SmartKey IsNot Nothing Then
                                ' The wrapper key and the key on the underlying record are cleared
                                ' separately, and each entry is saved right away.
                                s.SmartKey = Nothing
                            End If
                            s.Daten.SmartKey = Nothing
                            s.Daten.Speichern()
                        Next

                        ' The field's own key is cleared last, after all its entries.
                        AktuellerSchlagPF.SmartKey = Nothing
                        AktuellerSchlagPF.Daten.Speichern()

                    End If

                Case "Schlag komplett in Ceres anlegen"
                    If AktuellerSchlagPF IsNot Nothing Then
                        ' Sends the selected wrapper as it is, with no dialog, then saves the
                        ' field and each of its entries.
                        Parent.SSClient.SchlagToCeres(AktuellerSchlagPF)
                        AktuellerSchlagPF.Daten.Speichern()
                        For Each s In AktuellerSchlagPF.SatzListe
                            s.Daten.Speichern()
                        Next
                    End If
            End Select
        End Sub


    End Class
End Namespace
