' Maps a flat set of yes/no answers to XML through XmlSerializer, with no logic beyond field
' accessors. oekologisch-zertifiziert is the only optional element, and it appears only while
' oekologischzertifiziertSpecified is True.
Imports System.Xml.Serialization

Namespace Duengebedarf.EndoSH

    ''' <summary>
    ''' Elements are written in property declaration order, and each hyphenated element name is
    ''' fixed by its attribute, not by the property name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code")>
    Public Class betriebsdaten

        ''' <summary>
        ''' These three Booleans have no Specified flag, so each is always written, as false when
        ''' never set.
        ''' </summary>
        Private andereduengerausgebrachtField As Boolean

        Private kompostausgebrachtField As Boolean

        Private duengungsoderbeweidungseinschraenkungenField As Boolean

        Private oekologischzertifiziertField As Boolean

        ''' <summary>
        ''' Separates an answer of false from no answer; XmlSerializer sets it True when
        ''' oekologisch-zertifiziert is read.
        ''' </summary>
        Private oekologischzertifiziertFieldSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute("andere-duenger-ausgebracht", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property andereduengerausgebracht() As Boolean
            Get
                Return Me.andereduengerausgebrachtField
            End Get
            Set
                Me.andereduengerausgebrachtField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("kompost-ausgebracht", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property kompostausgebracht() As Boolean
            Get
                Return Me.kompostausgebrachtField
            End Get
            Set
                Me.kompostausgebrachtField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("duengungs-oder-beweidungseinschraenkungen", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property duengungsoderbeweidungseinschraenkungen() As Boolean
            Get
                Return Me.duengungsoderbeweidungseinschraenkungenField
            End Get
            Set
                Me.duengungsoderbeweidungseinschraenkungenField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("oekologisch-zertifiziert", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property oekologischzertifiziert() As Boolean
            Get
                Return Me.oekologischzertifiziertField
            End Get
            Set
                Me.oekologischzertifiziertField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the flag out of the XML; it pairs with oekologischzertifiziert only
        ''' through the name + Specified pattern.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property oekologischzertifiziertSpecified() As Boolean
            Get
                Return Me.oekologischzertifiziertFieldSpecified
            End Get
            Set
                Me.oekologischzertifiziertFieldSpecified = value
            End Set
        End Property

    End Class

End Namespace
