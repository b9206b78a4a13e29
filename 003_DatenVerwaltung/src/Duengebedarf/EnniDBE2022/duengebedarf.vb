' Maps one XML element onto four child parts: a reference year, a duengejahrbeginn object, a
' betriebsdaten object and an array of schlag entries, all read and written by XmlSerializer as
' unqualified elements.
Namespace Duengebedarf.EnniDBE2022
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class duengebedarf

    Private bezugsjahrField As String

    Private duengejahrbeginnField As duengejahrbeginn

    Private betriebsdatenField As betriebsdaten

    Private schlaegeField() As schlag

    ''' <summary>
    ''' Typed as String because xsd:integer has no size limit, so the year text passes through
    ''' without being narrowed to a .NET integer; Nothing leaves the element out.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer")> _
    Public Property bezugsjahr() As String
        Get
            Return Me.bezugsjahrField
        End Get
        Set
            Me.bezugsjahrField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property duengejahrbeginn() As duengejahrbeginn
        Get
            Return Me.duengejahrbeginnField
        End Get
        Set
            Me.duengejahrbeginnField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property betriebsdaten() As betriebsdaten
        Get
            Return Me.betriebsdatenField
        End Get
        Set
            Me.betriebsdatenField = value
        End Set
    End Property

    ''' <summary>
    ''' Written as a schlaege wrapper with one schlag element per array item; IsNullable False means
    ''' Nothing entries are skipped rather than written as nil, and a Nothing array writes no
    ''' wrapper.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
    Public Property schlaege() As schlag()
        Get
            Return Me.schlaegeField
        End Get
        Set
            Me.schlaegeField = value
        End Set
    End Property
End Class
End Namespace
