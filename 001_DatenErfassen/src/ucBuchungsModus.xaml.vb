' Empty code-behind class: the control adds no handlers or logic in code.
Imports System.Windows.Controls

Public Class ucBuchungsModus

End Class
