' Models the fertilising record as two XmlSerializer classes. dokumentationderduengung holds an
' array of duenger entries, and each duenger describes one fertiliser and its nutrient contents.
' Accessors only store and return fields. Several value-typed members have Boolean Specified
' partners that decide whether their elements are written, and the serializer sets those partners
' on read. Members without such a partner are written every time. Element names with hyphens come
' from attribute arguments, because VB identifiers cannot carry them.
Namespace Duengebedarf.EnniDBE2023


    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),
    System.SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code")>
    Partial Public Class duenger

        Private duengerbezeichnungField As String

        Private duengerbezeichnungbetriebField As String

        ''' <summary>
        ''' Both identifier strings may be set at once. Nothing in the class keeps only one of them
        ''' filled, and each Nothing value is simply omitted.
        ''' </summary>
        Private mineralduengeridField As String

        Private orgduengeridField As String

        ''' <summary>
        ''' No Specified partner, so this element is written for every entry.
        ''' </summary>
        Private naehrstofftraegerartField As naehrstofftraegerart

        Private dunggruppeField As dunggruppe

        ''' <summary>
        ''' Controls whether dunggruppe appears. It must be set explicitly, because the dunggruppe
        ''' setter leaves it untouched.
        ''' </summary>
        Private dunggruppeFieldSpecified As Boolean

        Private mineralduengergruppeField As mineralduengergruppe

        Private mineralduengergruppeFieldSpecified As Boolean

        ''' <summary>
        ''' artderwerte and einheit have no flags and are written with every entry.
        ''' </summary>
        Private artderwerteField As artderwerte

        Private einheitField As einheitnaehrstofftraeger

        ''' <summary>
        ''' Always written. An entry that never set a phosphate content still emits gehalt-P2O5 with
        ''' 0.
        ''' </summary>
        Private gehaltP2O5Field As Decimal

        Private gehaltNH4Field As Decimal

        Private gehaltNH4FieldSpecified As Boolean

        ''' <summary>
        ''' Also without a flag, unlike gehaltNH4 and verfuegbarN. A total nitrogen of 0 and an
        ''' unset value look the same in the XML.
        ''' </summary>
        Private gehaltNgesamtField As Decimal

        Private verfuegbarNField As Decimal

        Private verfuegbarNFieldSpecified As Boolean

        ''' <summary>
        ''' Optional dry-matter share. Its flag decides whether anteil-trockensubstanz is written.
        ''' </summary>
        Private anteiltrockensubstanzField As Decimal

        Private anteiltrockensubstanzFieldSpecified As Boolean

        ''' <summary>
        ''' The element name differs from the property name only by its hyphen.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("duenger-bezeichnung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property duengerbezeichnung() As String
            Get
                Return Me.duengerbezeichnungField
            End Get
            Set(value As String)
                Me.duengerbezeichnungField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("duenger-bezeichnung-betrieb", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property duengerbezeichnungbetrieb() As String
            Get
                Return Me.duengerbezeichnungbetriebField
            End Get
            Set(value As String)
                Me.duengerbezeichnungbetriebField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("mineralduenger-id", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property mineralduengerid() As String
            Get
                Return Me.mineralduengeridField
            End Get
            Set(value As String)
                Me.mineralduengeridField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("org-duenger-id", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property orgduengerid() As String
            Get
                Return Me.orgduengeridField
            End Get
            Set(value As String)
                Me.orgduengeridField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property naehrstofftraegerart() As naehrstofftraegerart
            Get
                Return Me.naehrstofftraegerartField
            End Get
            Set(value As naehrstofftraegerart)
                Me.naehrstofftraegerartField = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the stored value even when dunggruppeSpecified is False. Check the flag first
        ''' after reading.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property dunggruppe() As dunggruppe
            Get
                Return Me.dunggruppeField
            End Get
            Set(value As dunggruppe)
                Me.dunggruppeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property dunggruppeSpecified() As Boolean
            Get
                Return Me.dunggruppeFieldSpecified
            End Get
            Set(value As Boolean)
                Me.dunggruppeFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property mineralduengergruppe() As mineralduengergruppe
            Get
                Return Me.mineralduengergruppeField
            End Get
            Set(value As mineralduengergruppe)
                Me.mineralduengergruppeField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps this flag out of the XML. The serializer uses it only to decide about
        ''' mineralduengergruppe.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property mineralduengergruppeSpecified() As Boolean
            Get
                Return Me.mineralduengergruppeFieldSpecified
            End Get
            Set(value As Boolean)
                Me.mineralduengergruppeFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Element art-der-werte. Because it has no flag, it is written for every entry.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("art-der-werte", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property artderwerte() As artderwerte
            Get
                Return Me.artderwerteField
            End Get
            Set(value As artderwerte)
                Me.artderwerteField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property einheit() As einheitnaehrstofftraeger
            Get
                Return Me.einheitField
            End Get
            Set(value As einheitnaehrstofftraeger)
                Me.einheitField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("gehalt-P2O5", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property gehaltP2O5() As Decimal
            Get
                Return Me.gehaltP2O5Field
            End Get
            Set(value As Decimal)
                Me.gehaltP2O5Field = value
            End Set
        End Property

        ''' <summary>
        ''' Example: gehaltNH4 = 2.1 is written as &lt;gehalt-NH4&gt;2.1&lt;/gehalt-NH4&gt; only
        ''' while gehaltNH4Specified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("gehalt-NH4", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property gehaltNH4() As Decimal
            Get
                Return Me.gehaltNH4Field
            End Get
            Set(value As Decimal)
                Me.gehaltNH4Field = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property gehaltNH4Specified() As Boolean
            Get
                Return Me.gehaltNH4FieldSpecified
            End Get
            Set(value As Boolean)
                Me.gehaltNH4FieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Written as gehalt-N-gesamt whatever its value, since there is no Specified partner.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("gehalt-N-gesamt", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property gehaltNgesamt() As Decimal
            Get
                Return Me.gehaltNgesamtField
            End Get
            Set(value As Decimal)
                Me.gehaltNgesamtField = value
            End Set
        End Property

        ''' <summary>
        ''' Optional with its own flag, independent of gehaltNgesamt. No value is computed from the
        ''' other nitrogen fields.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("verfuegbar-N", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property verfuegbarN() As Decimal
            Get
                Return Me.verfuegbarNField
            End Get
            Set(value As Decimal)
                Me.verfuegbarNField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property verfuegbarNSpecified() As Boolean
            Get
                Return Me.verfuegbarNFieldSpecified
            End Get
            Set(value As Boolean)
                Me.verfuegbarNFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("anteil-trockensubstanz", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property anteiltrockensubstanz() As Decimal
            Get
                Return Me.anteiltrockensubstanzField
            End Get
            Set(value As Decimal)
                Me.anteiltrockensubstanzField = value
            End Set
        End Property

        ''' <summary>
        ''' Set to True on read when anteil-trockensubstanz is present. Otherwise it stays False and
        ''' the value stays 0.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property anteiltrockensubstanzSpecified() As Boolean
            Get
                Return Me.anteiltrockensubstanzFieldSpecified
            End Get
            Set(value As Boolean)
                Me.anteiltrockensubstanzFieldSpecified = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="dokumentation-der-duengung")> _
    Partial Public Class dokumentationderduengung

        ''' <summary>
        ''' Holds the fertiliser entries. Nothing means no wrapper element is written, and an empty
        ''' array gives an empty wrapper.
        ''' </summary>
        Private duengemittelField() As duenger

        ''' <summary>
        ''' XmlArray writes a duengemittel wrapper element around the items. Each item gets the
        ''' element name of its type. With IsNullable False, a Nothing entry is not written as an
        ''' xsi:nil element.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
         System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
        Public Property duengemittel() As duenger()
            Get
                ' Returns the stored array itself, not a copy, so changes made to its elements by
                ' a caller show in this object.
                Return Me.duengemittelField
            End Get
            Set(value As duenger())
                Me.duengemittelField = value
            End Set
        End Property
    End Class

End Namespace
