Namespace WelvaVia
    ''' <summary>
    ''' The cooperative page (ucWelvavia): machines, the cooperative's suggested and additional
    ''' plant-protection products, the Poseidon export of the bookings, the control evaluation and
    ''' the forecast models. Products are fetched for the cooperative's group, changes since the
    ''' last update (setting LetztesWelvaviaUpdate).
    ''' </summary>
    Public Class WelvaViaFunktionen
        Inherits ViewModelMaster

        Private Const Organisation As String = "WelvaVia"

        Public Function GetControl() As ucWelvavia
            Return New ucWelvavia With {.DataContext = Me}
        End Function

        Public Sub OnMaschinen()
            Dim M As New WelvaViaMaschinen
            M.ShowAnlegen()
        End Sub

        Public Sub OnPoseidon()
            Dim P As New WritePoseidonXML
            P.Schreiben()
        End Sub

        Public Sub OnSorten()
            MsgBox("In Vorbereitung")
        End Sub

        Public Sub OnPSMittel()
            Dim V As New VorgeschlageneMittel
            If V.ShowListe(Organisation, DModell.AktuelleSettings.LetztesWelvaviaUpdate) Then DModell.AktuelleSettings.LetztesWelvaviaUpdate = Now
        End Sub

        Public Sub OnWeitere()
            Dim E As New PSErweitern
            E.ShowErweitern(Organisation, DModell.AktuelleSettings.LetztesWelvaviaUpdate)
        End Sub

        Public Sub OnKontrollenAuswerten()
            Dim K As New VmKontrollZusammenfassung
            K.ShowZusammenfassung()
        End Sub

        Public Sub OnPrognoseModelle()
            Dim P As New VmPrognoseModell
            P.ShowPrognoseModell()
        End Sub
    End Class
End Namespace
