' Defines the duenger description and the dokumentationderduengung container that XmlSerializer
' maps to XML, with the container holding an array of duenger inside one wrapper element.
' XmlSerializer creates each object and calls the setters while reading, and calls the getters
' while writing, since the classes do nothing themselves. Optional value elements follow the
' ...Specified flag pattern: the element is written only when its flag is True, and assigning the
' value does not set the flag. Elements without a flag are always written, using type defaults
' when unset.
Imports System.Xml.Serialization

Namespace Duengebedarf.EndoSH

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")> _
    <System.SerializableAttribute()> _
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    <System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class duenger

        Private duengerbezeichnungField As String

        Private duengerbezeichnungbetriebField As String

        ''' <summary>
        ''' mineralduengerid and orgduengerid are independent strings, each omitted when Nothing.
        ''' The class neither requires one of them nor prevents both from being set.
        ''' </summary>
        Private mineralduengeridField As String

        Private orgduengeridField As String

        ''' <summary>
        ''' naehrstofftraegerart, artderwerte and einheit have no Specified flags. They are always
        ''' written and fall back to the enum's zero-value member if never assigned.
        ''' </summary>
        Private naehrstofftraegerartField As naehrstofftraegerart

        Private dunggruppeField As dunggruppe

        ''' <summary>
        ''' When False, the dunggruppe element is skipped even if an enum value has been stored. The
        ''' same holds for mineralduengergruppe and its flag.
        ''' </summary>
        Private dunggruppeFieldSpecified As Boolean

        Private mineralduengergruppeField As mineralduengergruppe

        Private mineralduengergruppeFieldSpecified As Boolean

        Private artderwerteField As artderwerte

        Private einheitField As einheitnaehrstofftraeger

        ''' <summary>
        ''' gehaltP2O5 and gehaltNgesamt have no flags, so both always appear in the output and show
        ''' 0 when never set.
        ''' </summary>
        Private gehaltP2O5Field As Decimal

        Private gehaltNH4Field As Decimal

        Private gehaltNH4FieldSpecified As Boolean

        Private gehaltNgesamtField As Decimal

        ''' <summary>
        ''' Stored as supplied. It is not computed from gehaltNgesamt or gehaltNH4, so a change to
        ''' those leaves this value untouched.
        ''' </summary>
        Private verfuegbarNField As Decimal

        Private verfuegbarNFieldSpecified As Boolean

        ''' <summary>
        ''' Optional through its flag. No range check is made, so any Decimal is accepted and
        ''' written.
        ''' </summary>
        Private anteiltrockensubstanzField As Decimal

        Private anteiltrockensubstanzFieldSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute("duenger-bezeichnung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property duengerbezeichnung() As String
            Get
                Return Me.duengerbezeichnungField
            End Get
            Set
                Me.duengerbezeichnungField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("duenger-bezeichnung-betrieb", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property duengerbezeichnungbetrieb() As String
            Get
                Return Me.duengerbezeichnungbetriebField
            End Get
            Set
                Me.duengerbezeichnungbetriebField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("mineralduenger-id", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property mineralduengerid() As String
            Get
                Return Me.mineralduengeridField
            End Get
            Set
                Me.mineralduengeridField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("org-duenger-id", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property orgduengerid() As String
            Get
                Return Me.orgduengeridField
            End Get
            Set
                Me.orgduengeridField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property naehrstofftraegerart() As naehrstofftraegerart
            Get
                Return Me.naehrstofftraegerartField
            End Get
            Set
                Me.naehrstofftraegerartField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property dunggruppe() As dunggruppe
            Get
                Return Me.dunggruppeField
            End Get
            Set
                Me.dunggruppeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property dunggruppeSpecified() As Boolean
            Get
                Return Me.dunggruppeFieldSpecified
            End Get
            Set
                Me.dunggruppeFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property mineralduengergruppe() As mineralduengergruppe
            Get
                Return Me.mineralduengergruppeField
            End Get
            Set
                Me.mineralduengergruppeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property mineralduengergruppeSpecified() As Boolean
            Get
                Return Me.mineralduengergruppeFieldSpecified
            End Get
            Set
                Me.mineralduengergruppeFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("art-der-werte", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property artderwerte() As artderwerte
            Get
                Return Me.artderwerteField
            End Get
            Set
                Me.artderwerteField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property einheit() As einheitnaehrstofftraeger
            Get
                Return Me.einheitField
            End Get
            Set
                Me.einheitField = value
            End Set
        End Property

        ''' <summary>
        ''' The element name uses capitals ("gehalt-P2O5"), unlike the lower-case "gehalt-p2o5" in
        ''' bodenuntersuchung. XML names are case-sensitive, so the two are different elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("gehalt-P2O5", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property gehaltP2O5() As Decimal
            Get
                Return Me.gehaltP2O5Field
            End Get
            Set
                Me.gehaltP2O5Field = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("gehalt-NH4", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property gehaltNH4() As Decimal
            Get
                Return Me.gehaltNH4Field
            End Get
            Set
                Me.gehaltNH4Field = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property gehaltNH4Specified() As Boolean
            Get
                Return Me.gehaltNH4FieldSpecified
            End Get
            Set
                Me.gehaltNH4FieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("gehalt-N-gesamt", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property gehaltNgesamt() As Decimal
            Get
                Return Me.gehaltNgesamtField
            End Get
            Set
                Me.gehaltNgesamtField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("verfuegbar-N", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property verfuegbarN() As Decimal
            Get
                Return Me.verfuegbarNField
            End Get
            Set
                Me.verfuegbarNField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property verfuegbarNSpecified() As Boolean
            Get
                Return Me.verfuegbarNFieldSpecified
            End Get
            Set
                Me.verfuegbarNFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("anteil-trockensubstanz", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property anteiltrockensubstanz() As Decimal
            Get
                Return Me.anteiltrockensubstanzField
            End Get
            Set
                Me.anteiltrockensubstanzField = value
            End Set
        End Property

        ''' <summary>
        ''' As with the other flags, XmlIgnore keeps this Boolean out of the XML. XmlSerializer
        ''' links it to anteiltrockensubstanz only by the name suffix Specified.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property anteiltrockensubstanzSpecified() As Boolean
            Get
                Return Me.anteiltrockensubstanzFieldSpecified
            End Get
            Set
                Me.anteiltrockensubstanzFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' TypeName sets the hyphenated XML schema type name for this class, because hyphens cannot
    ''' appear in the class identifier.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")> _
    <System.SerializableAttribute()> _
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    <System.ComponentModel.DesignerCategoryAttribute("code")> _
    <System.Xml.Serialization.XmlTypeAttribute(TypeName:="dokumentation-der-duengung")> _
    Public Class dokumentationderduengung

        ''' <summary>
        ''' Nothing and an empty array serialize differently. Nothing omits the wrapper element,
        ''' while an empty array writes an empty duengemittel element.
        ''' </summary>
        Private duengemittelField() As duenger

        ''' <summary>
        ''' XmlArray writes a duengemittel wrapper, and XmlArrayItem names each child after its
        ''' type. Two entries therefore become a duengemittel element containing two duenger
        ''' elements. IsNullable False means entries are never written with xsi:nil.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
         System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
        Public Property duengemittel() As duenger()
            Get
                ' Returns the stored array reference itself, so changing its elements through the
                ' result changes this object's data.
                Return Me.duengemittelField
            End Get
            Set
                Me.duengemittelField = value
            End Set
        End Property
    End Class

End Namespace
