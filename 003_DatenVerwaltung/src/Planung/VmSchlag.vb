Imports Datenmodel
Namespace Planung

    ''' <summary>
    ''' Pairs one Schlag with its SatzMaster entries and totals their counts.
    ''' </summary>
    Public Class VmSchlag

        Public Property Schlag As GrundDaten.Schlaege.Schlag
        ''' <summary>
        ''' Starts as an empty collection; GesamtAnzahl reads it, so it must not be set to Nothing.
        ''' </summary>
        Public Property SatzListe As ObjectModel.ObservableCollection(Of SatzMaster) = New ObjectModel.ObservableCollection(Of SatzMaster)
        ''' <summary>
        ''' Recomputed on every read, e.g. entries with GesamtZahl 3 and 4 give 7.
        ''' </summary>
        Public ReadOnly Property GesamtAnzahl As Integer
            Get

                ' Sum of all Satz counts. An empty SatzListe gives 0.
                Return SatzListe.Sum(Function(S) S.GesamtZahl)
            End Get
        End Property
    End Class
End Namespace
