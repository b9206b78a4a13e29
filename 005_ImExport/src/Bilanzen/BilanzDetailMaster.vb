Namespace Bilanzen
    ''' <summary>
    ''' Base of the balance tabs (previous years, mineral fertiliser, water, material flow,
    ''' grassland, roughage): each fills its values for the chosen year, checks its items and
    ''' reports whether its data are complete to the balance (Parent).
    ''' </summary>
    Public MustInherit Class BilanzDetailMaster
        Inherits ViewModelMaster

        Public Property Parent As BilanzenVW

        Public MustOverride ReadOnly Property DatenOK As Boolean
        Public MustOverride Sub JahreswerteEintragen(Jahr As Integer, Halbjahr As Boolean)
        Public MustOverride Sub TabAktivated()
        Public MustOverride Function ItemCheck(columnName As String) As String
    End Class

    ''' <summary>
    ''' A balance year to choose: a calendar year or the July–June economic year ending in Jahr.
    ''' BilanzJahr is the name shown and sent as the report name.
    ''' </summary>
    Public Class VmBilanzjahr
        Public Sub New(Name As String, Jahr As Integer, HalbJahr As Boolean)
            BilanzJahr = Name
            Me.Jahr = Jahr
            Me.HalbJahr = HalbJahr
        End Sub

        Public ReadOnly Property BilanzJahr As String
        Public ReadOnly Property Jahr As Integer
        Public ReadOnly Property HalbJahr As Boolean

        Public Overrides Function ToString() As String
            Return BilanzJahr
        End Function
    End Class
End Namespace

Namespace Bilanzen
    ''' <summary>Which yield a crop of the balance takes: the standard value, the booked harvest or one entered.</summary>
    Public Enum ErtragsOptionen
        Standard
        Dokumentiert
        Eigenwert
    End Enum
End Namespace
