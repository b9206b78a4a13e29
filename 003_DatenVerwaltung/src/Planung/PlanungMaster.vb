' Base view model for field planning. It keeps the fields (VmSchlag) in an observable list behind
' a filtered ListCollectionView, and it edits or deletes the plant-protection and fertiliser
' entries that come from collective bookings. OnShowPlanungEdit stores the chosen assignment and
' opens a modal dialog bound to this object. The dialog's button leads to OnButtonClick, which
' deletes or re-edits through the shared AktuelleZuodrdnung. Each delete first finds the matching
' VmSchlag and Satz row, then removes its entries by Zuordnung Id and re-evaluates that row, then
' marks the record deleted and saves it. Derived classes supply loading and the adding of entries.
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.Buchen
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Kulturen

Namespace Planung


    Public MustInherit Class PlanungMaster
        Inherits Datenmodel.DatenViewMaster

        ''' <summary>
        ''' OnEdit rebuilds plant-protection details only while PSGeladen is True and fertiliser
        ''' details only while DungGeladen is True.
        ''' </summary>
        Protected Friend DungGeladen As Boolean
        Protected Friend PSGeladen As Boolean

        Protected Sub New()
            MyBase.New()

        End Sub

        Public Property SchlagListe As ObjectModel.ObservableCollection(Of VmSchlag) = New ObjectModel.ObservableCollection(Of VmSchlag)
        ''' <summary>
        ''' The view wraps SchlagListe, so items added to or removed from that collection show up
        ''' here, subject to the filter set by FiltereSchlaege.
        ''' </summary>
        Public Property SchlagView As ListCollectionView = New ListCollectionView(SchlagListe)
        Public Property KulturListe As List(Of Datenmodel.GrundDaten.Kulturen.Kultur) = New List(Of Datenmodel.GrundDaten.Kulturen.Kultur)


#Region "Planungen"


        ''' <summary>
        ''' Result is passed ByRef: a handler sets it to True to report that the booking changed,
        ''' and OnButtonClick then reloads all data.
        ''' </summary>
        Public Event PlanungEdit(ByRef result As Boolean, Buchung As Buchen.Sammelbuchung)

        Public Property AktuelleZuodrdnung As BuchungsZuordnung
        Private fPEdit As fwpPlanungEdit

        ''' <summary>
        ''' The assignment stays in AktuelleZuodrdnung after the dialog closes, because the delete
        ''' and edit branches of OnButtonClick read it.
        ''' </summary>
        Public Sub OnShowPlanungEdit(Z As BuchungsZuordnung)
            AktuelleZuodrdnung = Z
            fPEdit = New fwpPlanungEdit
            fPEdit.DataContext = Me
            fPEdit.ShowDialog()
        End Sub

        ''' <summary>
        ''' Needs OnShowPlanungEdit to have run first, since fPEdit and AktuelleZuodrdnung are set
        ''' there.
        ''' </summary>
        Public Sub OnButtonClick(Modus As PlanungEditModi)

            ' The dialog closes before any confirmation prompt or edit handler runs, so those do
            ' not show over it.
            fPEdit.Close()
            Select Case Modus
                Case PlanungEditModi.DeleteOne
                    If Prüfen.Rückfrage(Nothing, "") Then OnDeleteZuordnung(AktuelleZuodrdnung)
                Case PlanungEditModi.DeleteAll
                    If Prüfen.Rückfrage(Nothing, "") Then OnDeleteSammelbuchung(AktuelleZuodrdnung.Sammelbuchung)
                Case PlanungEditModi.EditAll
                    Dim res As Boolean
                    RaiseEvent PlanungEdit(res, AktuelleZuodrdnung.Sammelbuchung)
                    If res Then DatenLaden()
            End Select

        End Sub

        ''' <summary>
        ''' Derived classes build the view entries for one detail and assignment; OnEdit calls these
        ''' after clearing the old entries.
        ''' </summary>
        Protected Friend MustOverride Sub AddPlanPS(PSM As PsMittel, VSatz As VmSatzPS, ZO As BuchungsZuordnung)
        Protected Friend MustOverride Sub AddDung(Satz As VmSatzDung, Mittel As BetriebsmittelElementMaster, Menge As Double, ZOrd As BuchungsZuordnung)
        Protected Friend MustOverride Sub DatenLaden()

        ''' <summary>
        ''' When several VmSchlag entries share the same Schlag instance, the last match decides
        ''' Satz. If none matches, Satz stays Nothing and RemoveBuchung does nothing, but the
        ''' assignment is still flagged and saved.
        ''' </summary>
        Public Sub OnDeleteZuordnung(value As BuchungsZuordnung)
            Dim Satz As SatzMaster = Nothing
            For Each SL As VmSchlag In SchlagListe
                ' The Schlag is matched by reference here, whereas OnEdit matches by Id.
                If SL.Schlag Is value.Schlag Then
                    If value.Satz Is Nothing Then
                        ' An assignment with no Satz is shown on the field's first row.
                        Satz = SL.SatzListe(0)
                    Else
                        For Each S As SatzMaster In SL.SatzListe
                            If S Is value.Satz Then Satz = S
                        Next
                    End If
                End If
            Next
            ' The view entries are removed before the record is flagged deleted and saved.
            Me.RemoveBuchung(Satz, value)
            value.geloescht = True
            value.Speichern(True, True, Nothing)
        End Sub

        ''' <summary>
        ''' Removes every entry of the row whose Zuordnung Id equals Value.Id, then re-evaluates the
        ''' row. Nothing is done for a Nothing row.
        ''' </summary>
        Private Sub RemoveBuchung(RefSatz As SatzMaster, Value As BuchungsZuordnung)

            If RefSatz Is Nothing = False Then
                If TypeOf RefSatz Is VmSatzPS Then
                    Dim S As VmSatzPS = RefSatz
                    ' Loops backwards so that removing item z does not shift the indices still to
                    ' be visited. For example, with 3 entries and matches at 1 and 2, index 2 goes
                    ' first and index 1 stays valid.
                    For z As Integer = S.Planungen.Count - 1 To 0 Step -1
                        If S.Planungen(z).Zuordnung.Id = Value.Id Then
                            S.Planungen.Remove(S.Planungen(z))
                        End If
                    Next

                Else
                    ' Rows that are neither VmSatzPS nor VmSatzDung are left unchanged but are
                    ' still re-evaluated below.
                    Dim S As VmSatzDung = TryCast(RefSatz, VmSatzDung)
                    If S Is Nothing = False Then
                        For z As Integer = S.DungMittel.Count - 1 To 0 Step -1
                            If S.DungMittel(z).Zuordnung.Id = Value.Id Then
                                S.DungMittel.Remove(S.DungMittel(z))
                            End If
                        Next
                    End If
                End If



                ' Bewerten recomputes the row from its remaining entries.
                RefSatz.Bewerten()
            End If
        End Sub

        Public Sub OnDeleteSammelbuchung(SBuchung As Buchen.Sammelbuchung)
            ' Loops over the assignments of the current assignment's collective booking. Each one
            ' is located and removed like in OnDeleteZuordnung, and then saved as deleted.
            For Each Z As BuchungsZuordnung In AktuelleZuodrdnung.Sammelbuchung.Zuordnungen
                Dim Satz As SatzMaster = Nothing
                For Each SL As VmSchlag In SchlagListe
                    If SL.Schlag Is Z.Schlag Then
                        If Z.Satz Is Nothing Then
                            Satz = SL.SatzListe(0)
                        Else
                            For Each S As SatzMaster In SL.SatzListe
                                If S Is Z.Satz Then Satz = S
                            Next
                        End If
                    End If
                Next
                RemoveBuchung(Satz, Z)
                Z.geloescht = True
                Z.Speichern(True, True, Nothing)
            Next

            ' The booking itself is flagged and saved only after all its assignments.
            SBuchung.geloescht = True
            SBuchung.Speichern(True, True, Nothing)
        End Sub

        ''' <summary>
        ''' Runs in two passes. First it removes the current entries of every assignment, deleted
        ''' ones included. Then it adds entries again from the booking details for the assignments
        ''' that are not deleted.
        ''' </summary>
        Public Sub OnEdit(SBuchung As Buchen.Sammelbuchung)
            For Each Z As BuchungsZuordnung In SBuchung.Zuordnungen
                Dim Satz As SatzMaster = Nothing
                For Each SL As VmSchlag In SchlagListe
                    If SL.Schlag Is Z.Schlag Then
                        If Z.Satz Is Nothing Then
                            Satz = SL.SatzListe(0)
                        Else
                            For Each S As SatzMaster In SL.SatzListe
                                If S Is Z.Satz Then Satz = S
                            Next
                        End If
                    End If
                Next
                RemoveBuchung(Satz, Z)
            Next
            For Each Z As BuchungsZuordnung In SBuchung.Zuordnungen
                If Z.geloescht = False Then
                    For Each Det As BuchungsDetailElementMaster In Z.Sammelbuchung.Details


                        ' Details are turned into entries only when the booking's status is
                        ' Gebucht. Otherwise the assignment ends up with no entries after the
                        ' first pass.
                        If Z.Sammelbuchung.Status = BuchungsStatus.Gebucht Then

                            If PSGeladen AndAlso Det.geloescht = False AndAlso TypeOf Det.Mittel Is Datenmodel.Betriebsmittel.PsMittel Then
                                Dim VSchlag As VmSchlag = SchlagListe.Where(Function(Slg) Slg.Schlag.Id = Z.Schlag.Id).FirstOrDefault
                                ' Continue For skips only this detail; later details of the same
                                ' assignment are still processed.
                                If VSchlag Is Nothing Then Continue For
                                ' On a field with Satzanbau and at least one Satz, an assignment
                                ' without a Satz goes onto every row. For example, with 3 rows
                                ' each PS detail calls AddPlanPS three times. Otherwise it goes
                                ' only onto the row whose Satz is the same instance, and on other
                                ' fields onto the first row.
                                If VSchlag.Schlag.Satzanbau AndAlso VSchlag.Schlag.SatzListe Is Nothing = False AndAlso VSchlag.Schlag.SatzListe.Count > 0 Then
                                    If Z.Satz Is Nothing Then
                                        For Each S In VSchlag.SatzListe
                                            AddPlanPS(Det.Mittel, S, Z)
                                            S.Bewerten()
                                        Next
                                    Else
                                        Dim VS As VmSatzPS = VSchlag.SatzListe.FirstOrDefault(Function(Sx) Sx.Satz Is Z.Satz)
                                        If VS IsNot Nothing Then
                                            AddPlanPS(Det.Mittel, VS, Z)
                                            VS.Bewerten()
                                        End If
                                    End If
                                Else
                                    Dim VS As VmSatzPS = VSchlag.SatzListe(0)
                                    AddPlanPS(Det.Mittel, VS, Z)
                                    VS.Bewerten()
                                End If
                            ElseIf DungGeladen AndAlso Det.geloescht = False AndAlso (TypeOf Det.Mittel Is Datenmodel.Betriebsmittel.MineralDuenger Or TypeOf Det.Mittel Is Datenmodel.Betriebsmittel.WirtschaftsDuenger) Then
                                ' Takes the same path as the PS branch, but for mineral or farm
                                ' fertiliser, and it also passes the detail's Menge to AddDung.
                                Dim VSchlag As VmSchlag = SchlagListe.Where(Function(Slg) Slg.Schlag.Id = Z.Schlag.Id).FirstOrDefault
                                If VSchlag Is Nothing Then Continue For
                                If VSchlag.Schlag.Satzanbau AndAlso VSchlag.Schlag.SatzListe Is Nothing = False AndAlso VSchlag.Schlag.SatzListe.Count > 0 Then
                                    If Z.Satz Is Nothing Then
                                        For Each S In VSchlag.SatzListe
                                            Me.AddDung(S, Det.Mittel, Det.Menge, Z)
                                            S.Bewerten()
                                        Next
                                    Else
                                        Dim VS As VmSatzDung = VSchlag.SatzListe.FirstOrDefault(Function(Sx) Sx.Satz Is Z.Satz)
                                        If VS IsNot Nothing Then
                                            Me.AddDung(VS, Det.Mittel, Det.Menge, Z)
                                            VS.Bewerten()
                                        End If
                                    End If
                                Else
                                    Dim VS As VmSatzDung = VSchlag.SatzListe(0)
                                    Me.AddDung(VS, Det.Mittel, Det.Menge, Z)
                                    VS.Bewerten()
                                End If
                            End If
                        End If
                    Next
                End If

            Next
        End Sub

#End Region

#Region "Filter"

        ''' <summary>
        ''' A single instance holds the current crop and show-all setting, and its Filter method
        ''' reads them each time the view refreshes.
        ''' </summary>
        Private Class SchlagFilter
            Public Kultur As Kulturen.Kultur
            Public AlleZeigen As Boolean

            Public Function Filter(item As Object) As Boolean
                Dim VSchlag As VmSchlag = TryCast(item, VmSchlag)

                ' A field with GesamtAnzahl 0 is hidden unless AlleZeigen is True. For example,
                ' with AlleZeigen True and no crop, such a field is shown.
                If VSchlag Is Nothing = False AndAlso (VSchlag.GesamtAnzahl > 0 OrElse AlleZeigen) Then
                    ' No crop, or a crop without an Id, stands for all crops. Otherwise the main
                    ' crop must be this very Kultur instance; an equal Id on another instance does
                    ' not match.
                    If Kultur?.Id.HasValue = True Then
                        Return VSchlag.Schlag.Hauptkultur Is Kultur
                    Else
                        Return True
                    End If
                Else
                    Return False
                End If
            End Function

        End Class
        Private SFilter As SchlagFilter = New SchlagFilter

        Public Property AktuelleKultur As Kulturen.Kultur
            Get
                Return _AktuelleKultur
            End Get
            Set(value As Kulturen.Kultur)
                ' The filter copy is updated before the refresh so that the new crop is the one
                ' applied.
                _AktuelleKultur = value
                SFilter.Kultur = value
                FiltereSchlaege()
            End Set
        End Property

        Public Property AlleZeigen As Boolean
            Get
                Return _AlleZeigen
            End Get
            Set(value As Boolean)
                _AlleZeigen = value
                SFilter.AlleZeigen = value
                FiltereSchlaege()
            End Set
        End Property


        Dim _AktuelleKultur As Kulturen.Kultur
        Dim _AlleZeigen As Boolean

        Private Sub FiltereSchlaege()
            ' Assigning the Filter property makes the ListCollectionView re-evaluate all items
            ' with the updated SFilter values.
            SchlagView.Filter = AddressOf SFilter.Filter
        End Sub
#End Region
    End Class
End Namespace
