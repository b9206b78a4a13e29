' Declares two nested delegate signatures for handlers that take a single ProgressInfo or
' ExternCall argument.
Imports System.Windows
Imports Newtonsoft.Json
Imports NetTopologySuite.Algorithm
Imports Renci.SshNet

Partial Public Class PostDatenUpdate

    Public Delegate Sub ProgressEventHandler(value As ProgressInfo)
    Public Delegate Sub CallExternEventHandler(value As ExternCall)

End Class
