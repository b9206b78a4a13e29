' Describes a farm for XmlSerializer as three unqualified child elements: an ansprechpartner
' object, a betriebsstaette object and the betriebsnummer text. Option Strict Off lets the file
' compile with late binding and implicit narrowing, though these property bodies only store and
' return references.
Option Strict Off
Imports System.Xml.Serialization
Namespace Duengebedarf.EnniDBE2023
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class betrieb

    Private ansprechpartnerField As ansprechpartner

    Private betriebsstaetteField As betriebsstaette

    Private betriebsnummerField As String

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property ansprechpartner() As ansprechpartner
        Get
            Return Me.ansprechpartnerField
        End Get
        Set
            Me.ansprechpartnerField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property betriebsstaette() As betriebsstaette
        Get
            Return Me.betriebsstaetteField
        End Get
        Set
            Me.betriebsstaetteField = value
        End Set
    End Property

    ''' <summary>
    ''' Held as text, so leading zeros or non-digit characters in the number survive a round trip
    ''' unchanged; Nothing drops the element.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property betriebsnummer() As String
        Get
            Return Me.betriebsnummerField
        End Get
        Set
            Me.betriebsnummerField = value
        End Set
    End Property
End Class
End Namespace
