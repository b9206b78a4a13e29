''' <summary>
''' Code-behind for this view that keeps only a private Boolean, WindowAktiv.
''' </summary>
Class ucMaschinenverwaltung

    Private WindowAktiv As Boolean

End Class
