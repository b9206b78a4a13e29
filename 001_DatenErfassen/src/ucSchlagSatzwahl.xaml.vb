' Class for the control, with no members of its own.
Imports System.Windows
Imports System.Windows.Controls

Public Class ucSchlagSatzwahl
End Class
