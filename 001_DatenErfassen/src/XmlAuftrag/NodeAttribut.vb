' Wraps an XML node given at construction, beside a separately settable name attribute.
Imports System.Xml

Namespace XmlAuftrag
    Public Class NodeAttribut

    Sub New(e As XmlNode)
        Element = e
    End Sub

    Public Property Element As XmlNode
    Public Property NameAttribute As XmlAttribute

End Class

End Namespace
