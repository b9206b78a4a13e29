Partial Public Class fwpEigentümer
    Inherits Global.System.Windows.Window

    Friend WithEvents btOK As Global.System.Windows.Controls.Button

    Friend WithEvents btCancel As Global.System.Windows.Controls.Button
End Class
