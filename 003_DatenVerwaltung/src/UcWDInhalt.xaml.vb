' Declares the control class only and adds no behavior of its own.
Imports System.Windows.Controls
Public Class ucWDInhalt

End Class
