' Base for collections of booking details that keeps each detail inside the Details collection of
' its Sammelbuchung and raises MapObjectChanged after each insertion there. On the server addToMap
' inserts directly. Otherwise it goes through the model's Dispatcher, so the ObservableCollection
' is changed on its owning thread. When loading from the old Access table, ElementIsCreated links
' each row to a Sammelbuchung through BuchungsZuordnungsListe. Rows whose BasisID is not yet in
' that list are dropped, so the BuchungsZuordnungen must be loaded first.
Imports System.Collections.ObjectModel
Imports System.Windows.Threading
Imports Datenmodel.Stuff
Namespace Buchen
Public MustInherit Class BuchungsDetailMaster
    Inherits DatenMaster
    Public Property BuchungsDetailListe As ObservableDictionary(Of Guid, BuchungsDetailMaster)
    Public Buchungen As BuchungsZuordnungen
    Public Sub New(ByVal datenmodel As Daten)
        MyBase.New(datenmodel)
        Buchungen = Me.Datenmodel.Buchungen.BuchungsZuordnungen
    End Sub
    Public Overrides Function addToMap(o2 As Object) As Object

        Dim element As BuchungsDetailElementMaster = o2
        ' Only details not yet in their Sammelbuchung's Details are inserted. With no
        ' Sammelbuchung or no Details, the element is returned unchanged.
        If element.Sammelbuchung?.Details IsNot Nothing AndAlso Not element.Sammelbuchung?.Details?.Contains(element) Then
            If Datenmodel.IstServer Then
                Return addToDetails(o2)
            Else
                Return addToMapDispatched(o2)
            End If

        Else
            Return element
        End If

    End Function
    Private Function addToMapDispatched(ByVal o As Object) As Object
        Dim disp As Dispatcher = Datenmodel.Dispatcher
        If disp Is Nothing OrElse disp.CheckAccess Then
            Return addToDetails(o)
        Else
            ' Invoke blocks until the Dispatcher thread has rerun this method, where CheckAccess
            ' passes, and then returns that result.
            Return disp.Invoke(New Func(Of Object, Object)(AddressOf addToMapDispatched), o)
        End If
    End Function
    Private Function addToDetails(ByVal o As Object) As Object
        Dim det As ObservableCollection(Of BuchungsDetailElementMaster) = o.Sammelbuchung.Details
        ' Removes the first earlier entry with the same Id before adding, so reloading a detail
        ' replaces it instead of appending a second copy.
        Dim det2 As BuchungsDetailElementMaster = det.FirstOrDefault(Function(e) e.Id = CType(o.Id, Guid?))

        If det2 IsNot Nothing Then
            det.Remove(det2)


        End If
        det.Add(o)
        OnMapObjectChanged(CType(o, BuchungsDetailElementMaster))

        Return o
    End Function
    Protected Overrides Function ElementIsCreated(ByVal o As Object, row As DataRow) As Object


        If Tabelle.AccessAlt Then
            o.BasisIdAlt = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.BuchungsZuordnung, getDBItem(row, "BasisID", Datenbank.DatenArt.UUID), Nothing)


            If Not Datenmodel.Buchungen.BuchungsZuordnungen.BuchungsZuordnungsListe.ContainsKey(o.BasisIdAlt) Then
                If TypeOf o IsNot KoDetail Then Print.AccessAlt("Datenmodel -> BuchungsDetailMaster -> ElementIsCreated: falsche Basis Id " & o.BasisIdAlt.ToString & " " & o.GetType.ToString)
                Return Nothing
            End If


            o.SammelBuchung = Datenmodel.Buchungen.BuchungsZuordnungen.BuchungsZuordnungsListe(o.BasisIdAlt)?.Sammelbuchung


            ' Keeps only rows whose BasisID is the first Zuordnung of the Sammelbuchung. Rows
            ' belonging to its other Zuordnungen yield Nothing.
            If Not o.SammelBuchung.Zuordnungen(0).Id = o.BasisIdAlt Then
                Return Nothing
            End If
        Else

        End If

        Return o
    End Function
    Public Event MapObjectChanged(o As BuchungsDetailElementMaster)

    Friend Overloads Sub OnMapObjectChanged(o As BuchungsDetailElementMaster)
        RaiseEvent MapObjectChanged(o)

    End Sub
    Public MustOverride Sub ResetAll()

    Public Overrides Function InitServer() As DatenMaster
        ResetAll()

        Return Me
    End Function

End Class
End Namespace
