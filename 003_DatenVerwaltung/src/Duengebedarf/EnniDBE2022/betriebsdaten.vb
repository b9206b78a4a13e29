' Carries four yes/no facts about the farm as unqualified child elements for XmlSerializer,
' mapping hyphenated XML names onto property names without hyphens. Only the
' oekologisch-zertifiziert flag is optional: its paired Specified flag decides whether that
' element is written, while the other three are written whether they are true or false.
Imports System.Xml.Serialization
Namespace Duengebedarf.EnniDBE2022
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class betriebsdaten

    Private andereduengerausgebrachtField As Boolean

    Private kompostausgebrachtField As Boolean

    Private duengungsoderbeweidungseinschraenkungenField As Boolean

    Private oekologischzertifiziertField As Boolean

    ''' <summary>
    ''' Stays False unless set, so an object built in code leaves out oekologisch-zertifiziert on
    ''' serialization even when oekologischzertifiziert is True; reading XML that contains the
    ''' element sets it to True.
    ''' </summary>
    Private oekologischzertifiziertFieldSpecified As Boolean

    <System.Xml.Serialization.XmlElementAttribute("andere-duenger-ausgebracht", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property andereduengerausgebracht() As Boolean
        Get
            Return Me.andereduengerausgebrachtField
        End Get
        Set
            Me.andereduengerausgebrachtField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("kompost-ausgebracht", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property kompostausgebracht() As Boolean
        Get
            Return Me.kompostausgebrachtField
        End Get
        Set
            Me.kompostausgebrachtField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("duengungs-oder-beweidungseinschraenkungen", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property duengungsoderbeweidungseinschraenkungen() As Boolean
        Get
            Return Me.duengungsoderbeweidungseinschraenkungenField
        End Get
        Set
            Me.duengungsoderbeweidungseinschraenkungenField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("oekologisch-zertifiziert", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property oekologischzertifiziert() As Boolean
        Get
            Return Me.oekologischzertifiziertField
        End Get
        Set
            Me.oekologischzertifiziertField = value
        End Set
    End Property

    ''' <summary>
    ''' Kept out of the XML itself; XmlSerializer reads it to decide whether to write the element
    ''' and sets it after parsing, so set it together with the value.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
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
