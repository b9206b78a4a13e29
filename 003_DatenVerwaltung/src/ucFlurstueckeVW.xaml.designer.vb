Partial Public Class ucFlurstueckeVW
    Inherits Global.System.Windows.Controls.UserControl

    Friend WithEvents panDetail As Global.System.Windows.Controls.DockPanel
End Class
