' Serves as the XML document root: XmlRoot maps the enni element with no namespace, and
' XmlSerializer fills its betrieb, bezugsjahr, duengebedarf, dokumentation-der-duengung and
' n-170-begrenzung children plus a version attribute. Each child object is held by reference and
' returned unchanged, so callers build or read the whole tree through these properties. Of the
' children only bezugsjahr is a value type, so it alone needs a Specified flag to be left out.
Option Strict Off
Imports System.Xml.Serialization
Namespace Duengebedarf.EnniDBE2023
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=False)>
Partial Public Class enni

    Private betriebField As betrieb

    ''' <summary>
    ''' Defaults to 0 and is written only while bezugsjahrSpecified is True, so a year set in code
    ''' does not appear in the XML unless that flag is also set.
    ''' </summary>
    Private bezugsjahrField As Integer

    Private bezugsjahrFieldSpecified As Boolean

    Private duengebedarfField As duengebedarf

    Private dokumentationderduengungField As dokumentationderduengung

    Private n170begrenzungField As n170begrenzung

    Private versionField As String

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property betrieb() As betrieb
        Get
            Return Me.betriebField
        End Get
        Set
            Me.betriebField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property bezugsjahr() As Integer
        Get
            Return Me.bezugsjahrField
        End Get
        Set
            Me.bezugsjahrField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property bezugsjahrSpecified() As Boolean
        Get
            Return Me.bezugsjahrFieldSpecified
        End Get
        Set
            Me.bezugsjahrFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property duengebedarf() As duengebedarf
        Get
            Return Me.duengebedarfField
        End Get
        Set
            Me.duengebedarfField = value
        End Set
    End Property

    ''' <summary>
    ''' Explicit names carry the hyphens that a VB identifier cannot contain, so renaming the
    ''' property leaves the XML name intact.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("dokumentation-der-duengung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property dokumentationderduengung() As dokumentationderduengung
        Get
            Return Me.dokumentationderduengungField
        End Get
        Set
            Me.dokumentationderduengungField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("n-170-begrenzung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property n170begrenzung() As n170begrenzung
        Get
            Return Me.n170begrenzungField
        End Get
        Set
            Me.n170begrenzungField = value
        End Set
    End Property

    ''' <summary>
    ''' Serialized as an attribute on the root element instead of a child; Nothing leaves the
    ''' attribute out.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property version() As String
        Get
            Return Me.versionField
        End Get
        Set
            Me.versionField = value
        End Set
    End Property
End Class
End Namespace
