Partial Public Class fwpFlurstück
    Inherits Global.System.Windows.Window

    Friend WithEvents btNeuGemarkung As Global.System.Windows.Controls.Button

    Friend WithEvents btNeuEigentümer As Global.System.Windows.Controls.Button

    Friend WithEvents btOK As Global.System.Windows.Controls.Button

    Friend WithEvents btCancel As Global.System.Windows.Controls.Button
End Class
