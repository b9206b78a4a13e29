Imports System.Collections.ObjectModel
Imports PortalClient.DüngeportalV3

Namespace Duengebedarf
    ''' <summary>
    ''' Reference lists of the Baden-Württemberg fertiliser portal (crops, previous crops, catch
    ''' crops, districts, fertilisers) and the portal client that the calculation uses. The lists
    ''' are loaded in the background; DatenGeladen or FehlerBeimLaden tells the outcome on the
    ''' caller's thread.
    ''' </summary>
    Public Class ReferenzdatenBW
        Inherits ViewModellMaster

        ''' <summary>
        ''' Raised only after every requested list has been filled, and DatenSindGeladen is already
        ''' True by then, so handlers can rely on it.
        ''' </summary>
        Public Event DatenGeladen()
        Public Event FehlerBeimLaden()

        ''' <summary>
        ''' Becomes True after a successful load and False after any failure. It is not reset when a
        ''' new load starts, so during a reload it still reports the previous outcome.
        ''' </summary>
        Public Property DatenSindGeladen As Boolean
        ''' <summary>
        ''' The observable lists are cleared and refilled in place, so bound views keep the same
        ''' collection. Gemarkungen and Dünger are replaced with new list objects instead.
        ''' </summary>
        Public Property HauptKulturListe As New ObservableCollection(Of KulturElement)
        Public Property VorKulturListe As New ObservableCollection(Of ListElement)
        Public Property ZwichenfruchtListe As New ObservableCollection(Of ListElement)
        Public Property Gemarkungen As New List(Of Referenzdaten)
        Public Property Dünger As New List(Of Referenzdaten)
        Public Property DüngerListe As New ObservableCollection(Of DüngerElement)

        ''' <summary>
        ''' Created on first use and then kept. Changing the production setting later does not
        ''' switch the address of this instance.
        ''' </summary>
        Private xPoClient As Client
        ''' <summary>
        ''' The portal's production or test address, by the user setting, as for the balance.
        ''' </summary>
        Public ReadOnly Property ClientPortal As Client
            Get
                If xPoClient Is Nothing Then
                    If DModell.AktuelleSettings.PortalBWPrdouktiv Then
                        xPoClient = New Client("https://www.duengung-bw.de/landwirt-partner-ws")
                    Else
                        xPoClient = New Client("https://test.duengung-bw.de/landwirt-partner-ws")
                    End If
                End If
                Return xPoClient
            End Get
        End Property

        ''' <summary>
        ''' Loads the crop list, and unless NurKulturen is set also the other lists.
        ''' </summary>
        Public Async Sub AlleReferenzdatenLaden(NurKulturen As Boolean)
            ' Being an Async Sub, the caller cannot await it and learns the outcome only through
            ' the two events. A failure in any Laden call stops the run where it is: lists filled
            ' before the failure stay filled, and the one just cleared stays empty.
            Try
                HauptKulturListe.Clear()
                ' Both flags are True only when the property text equals "true". Val turns a
                ' missing depth ("") into 0 and reads only a leading number, so "30 cm" gives 30.
                For Each R In Await Laden(ReferenzdatenType.KULTUREN)
                    HauptKulturListe.Add(New KulturElement With {.Id = R.Key, .Name = Wert(R, "name", "bezeichnung"), .Gruppe = Wert(R, "gruppe"),
                                         .NSVkultur = Wert(R, "nsv") = "true", .GrundUndKopfDüngung = Wert(R, "grund_und_kopfduengung") = "true",
                                         .ProbeTiefe = Val(Wert(R, "probentiefe"))})
                Next
                ' With NurKulturen set, the other lists keep whatever an earlier load left in
                ' them.
                If Not NurKulturen Then
                    VorKulturListe.Clear()
                    For Each R In Await Laden(ReferenzdatenType.VORFRUECHTE)
                        VorKulturListe.Add(New ListElement With {.Id = R.Key, .Name = Wert(R, "name", "bezeichnung")})
                    Next
                    ZwichenfruchtListe.Clear()
                    For Each R In Await Laden(ReferenzdatenType.ZWISCHENFRUECHTE)
                        ZwichenfruchtListe.Add(New ListElement With {.Id = R.Key, .Name = Wert(R, "name", "bezeichnung")})
                    Next
                    ' Districts are kept as raw entries with no element conversion. Fertilisers
                    ' are kept raw and are also converted for DüngerListe.
                    Gemarkungen = Await Laden(ReferenzdatenType.GEMARKUNGEN)
                    Dünger = Await Laden(ReferenzdatenType.DUENGER)
                    DüngerListe.Clear()
                    For Each R In Dünger
                        DüngerListe.Add(New DüngerElement With {.Id = R.Key, .Name = Wert(R, "name", "bezeichnung"), .Gruppe = Wert(R, "art"), .Einheit = Wert(R, "einheit")})
                    Next
                End If
                DatenSindGeladen = True
                RaiseEvent DatenGeladen()
            Catch ex As Exception
                DatenSindGeladen = False
                MsgBox("Die Referenzdaten des Düngeportals konnten nicht geladen werden:" & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "ProFlura")
                RaiseEvent FehlerBeimLaden()
            End Try
        End Sub

        ''' <summary>
        ''' Converts each portal entry into a Referenzdaten with its key, the requested type and its
        ''' name/value pairs, keeping the portal's order. A null list from the portal gives an empty
        ''' result, and an entry without properties gets none.
        ''' </summary>
        Private Async Function Laden(Typ As ReferenzdatenType) As Task(Of List(Of Referenzdaten))
            Dim Liste As New List(Of Referenzdaten)
            For Each R In If(Await ClientPortal.GetReferenzdatenAsync(Typ), New List(Of Referenzdatum))
                Dim Eintrag As New Referenzdaten With {.Key = R.Key, .DatenTyp = Typ}
                If R.Eigenschaften IsNot Nothing Then
                    For Each E In R.Eigenschaften
                        Eintrag.Eigenschaften.Add(New Referenzdaten.Eigenschaft With {.Name = E.Key, .Value = E.Value})
                    Next
                End If
                Liste.Add(Eintrag)
            Next
            Return Liste
        End Function

        ''' <summary>The first of the named properties that the entry has, else "".</summary>
        Private Shared Function Wert(R As Referenzdaten, ParamArray Namen As String()) As String
            ' Names are tried in the order given, and the first one present wins even if its value
            ' is empty. For example, an entry with name "" and bezeichnung "Weizen" yields "".
            For Each N In Namen
                Dim E = R.Eigenschaften.FirstOrDefault(Function(x) x.Name = N)
                If E IsNot Nothing Then Return E.Value
            Next
            Return ""
        End Function
    End Class
End Namespace
