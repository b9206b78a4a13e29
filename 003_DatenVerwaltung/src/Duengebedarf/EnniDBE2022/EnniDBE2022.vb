' Defines the classes that XmlSerializer maps to and from fertiliser documentation XML. There is a
' fertiliser entry with its nutrient contents, a wrapper that holds an array of those entries, a
' grazing record and a soil-analysis record. Each class keeps private fields behind public
' properties, and the attributes on those properties fix the XML element names, data types and
' namespace form. For optional value-typed elements, a companion Boolean ...Specified property
' decides whether the element is written, and the serializer sets it when the element is read, so
' callers must set the value and its flag together. Properties are written in declaration order,
' and readers expecting the schema's sequence depend on that order.
Imports System.Xml.Serialization

Namespace Duengebedarf.EnniDBE2022
    
    ''' <summary>
    ''' One fertiliser entry, written inside dokumentationderduengung as a duenger item element.
    ''' DebuggerStepThrough makes the debugger step over these plain accessors. With no XmlType or
    ''' XmlRoot attribute, the serializer names the type and a standalone root element after the
    ''' class itself.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class duenger
        
        ''' <summary>
        ''' The string fields need no Specified flag, because XmlSerializer leaves out an element
        ''' whose reference value is Nothing.
        ''' </summary>
        Private duengerbezeichnungField As String
        
        Private duengerbezeichnungbetriebField As String
        
        ''' <summary>
        ''' Both id strings are independent: each can be set, or both can stay Nothing, because
        ''' nothing in this class ties them to each other or to naehrstofftraegerart.
        ''' </summary>
        Private mineralduengeridField As String
        
        Private orgduengeridField As String
        
        ''' <summary>
        ''' This field has no Specified companion, so the element is always written, with its type's
        ''' default value when it was never assigned.
        ''' </summary>
        Private naehrstofftraegerartField As naehrstofftraegerart
        
        ''' <summary>
        ''' dunggruppe is written only while dunggruppeFieldSpecified is True. That flag starts
        ''' False, so assigning only the value produces no element.
        ''' </summary>
        Private dunggruppeField As dunggruppe
        
        Private dunggruppeFieldSpecified As Boolean
        
        ''' <summary>
        ''' Paired with mineralduengergruppeFieldSpecified in the same way as dunggruppe and its
        ''' flag.
        ''' </summary>
        Private mineralduengergruppeField As mineralduengergruppe
        
        Private mineralduengergruppeFieldSpecified As Boolean
        
        ''' <summary>
        ''' artderwerte and einheit have no flags, so both elements are always emitted.
        ''' </summary>
        Private artderwerteField As artderwerte
        
        Private einheitField As einheitnaehrstofftraeger
        
        ''' <summary>
        ''' gehaltP2O5 has no flag, so a freshly created duenger serializes
        ''' &lt;gehalt-P2O5&gt;0&lt;/gehalt-P2O5&gt; even if no content was ever entered.
        ''' </summary>
        Private gehaltP2O5Field As Decimal
        
        ''' <summary>
        ''' The NH4 content counts only together with gehaltNH4FieldSpecified. A value of 3.5 with
        ''' the flag False is dropped on write.
        ''' </summary>
        Private gehaltNH4Field As Decimal
        
        Private gehaltNH4FieldSpecified As Boolean
        
        ''' <summary>
        ''' Always written, like gehaltP2O5, because it has no flag.
        ''' </summary>
        Private gehaltNgesamtField As Decimal
        
        ''' <summary>
        ''' verfuegbarN is optional through verfuegbarNFieldSpecified. After reading XML without
        ''' that element the value is 0 and the flag is False, which tells "absent" apart from an
        ''' explicit 0.
        ''' </summary>
        Private verfuegbarNField As Decimal
        
        Private verfuegbarNFieldSpecified As Boolean
        
        ''' <summary>
        ''' Dry-matter share, optional through its own flag in the same way as verfuegbarN.
        ''' </summary>
        Private anteiltrockensubstanzField As Decimal
        
        Private anteiltrockensubstanzFieldSpecified As Boolean
        
        ''' <summary>
        ''' Hyphenated XML names cannot be VB identifiers, so the element name is given explicitly.
        ''' Unqualified writes the child element without a namespace prefix.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("duenger-bezeichnung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property duengerbezeichnung() As String
            Get
                Return Me.duengerbezeichnungField
            End Get
            Set
                Me.duengerbezeichnungField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("duenger-bezeichnung-betrieb", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property duengerbezeichnungbetrieb() As String
            Get
                Return Me.duengerbezeichnungbetriebField
            End Get
            Set
                Me.duengerbezeichnungbetriebField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("mineralduenger-id", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property mineralduengerid() As String
            Get
                Return Me.mineralduengeridField
            End Get
            Set
                Me.mineralduengeridField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("org-duenger-id", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property orgduengerid() As String
            Get
                Return Me.orgduengeridField
            End Get
            Set
                Me.orgduengeridField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Without an explicit name, the element takes the property name naehrstofftraegerart.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property naehrstofftraegerart() As naehrstofftraegerart
            Get
                Return Me.naehrstofftraegerartField
            End Get
            Set
                Me.naehrstofftraegerartField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property dunggruppe() As dunggruppe
            Get
                Return Me.dunggruppeField
            End Get
            Set
                Me.dunggruppeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML, and the serializer links it to
        ''' dunggruppe purely by the "Specified" name suffix. Renaming either property breaks that
        ''' link.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property dunggruppeSpecified() As Boolean
            Get
                Return Me.dunggruppeFieldSpecified
            End Get
            Set
                Me.dunggruppeFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property mineralduengergruppe() As mineralduengergruppe
            Get
                Return Me.mineralduengergruppeField
            End Get
            Set
                Me.mineralduengergruppeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property mineralduengergruppeSpecified() As Boolean
            Get
                Return Me.mineralduengergruppeFieldSpecified
            End Get
            Set
                Me.mineralduengergruppeFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Element name art-der-werte; always written because no Specified member exists for it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("art-der-werte", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property artderwerte() As artderwerte
            Get
                Return Me.artderwerteField
            End Get
            Set
                Me.artderwerteField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property einheit() As einheitnaehrstofftraeger
            Get
                Return Me.einheitField
            End Get
            Set
                Me.einheitField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Decimals are written in invariant culture, so 12.5 becomes "12.5" whatever the machine's
        ''' locale is.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("gehalt-P2O5", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property gehaltP2O5() As Decimal
            Get
                Return Me.gehaltP2O5Field
            End Get
            Set
                Me.gehaltP2O5Field = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("gehalt-NH4", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property gehaltNH4() As Decimal
            Get
                Return Me.gehaltNH4Field
            End Get
            Set
                Me.gehaltNH4Field = value
            End Set
        End Property
        
        ''' <summary>
        ''' Set this to True whenever gehaltNH4 holds a real value. For example, gehaltNH4 = 4.2
        ''' with the flag True writes &lt;gehalt-NH4&gt;4.2&lt;/gehalt-NH4&gt;.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property gehaltNH4Specified() As Boolean
            Get
                Return Me.gehaltNH4FieldSpecified
            End Get
            Set
                Me.gehaltNH4FieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("gehalt-N-gesamt", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property gehaltNgesamt() As Decimal
            Get
                Return Me.gehaltNgesamtField
            End Get
            Set
                Me.gehaltNgesamtField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Element verfuegbar-N; written only when verfuegbarNSpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("verfuegbar-N", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property verfuegbarN() As Decimal
            Get
                Return Me.verfuegbarNField
            End Get
            Set
                Me.verfuegbarNField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The serializer sets this to True when it reads a verfuegbar-N element, so after
        ''' deserialization it reports whether the source contained one.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property verfuegbarNSpecified() As Boolean
            Get
                Return Me.verfuegbarNFieldSpecified
            End Get
            Set
                Me.verfuegbarNFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("anteil-trockensubstanz", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property anteiltrockensubstanz() As Decimal
            Get
                Return Me.anteiltrockensubstanzField
            End Get
            Set
                Me.anteiltrockensubstanzField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Controls whether anteil-trockensubstanz is emitted; it is set by the serializer when the
        ''' element is read.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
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
    ''' Wraps the list of fertiliser entries. TypeName gives the XML type the hyphenated name
    ''' dokumentation-der-duengung, which a VB class name cannot carry.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="dokumentation-der-duengung")>  _
    Public Class dokumentationderduengung
        
        ''' <summary>
        ''' Holds the entries as a plain array. Nothing and an empty array are both valid states,
        ''' and they serialize differently.
        ''' </summary>
        Private duengemittelField() As duenger
        
        ''' <summary>
        ''' XmlArray writes a wrapper element &lt;duengemittel&gt; with one &lt;duenger&gt; child
        ''' per entry, so two entries give two duenger children. With the attribute's default
        ''' IsNullable of False, a Nothing array writes no wrapper at all. IsNullable False on the
        ''' items means null entries get no xsi:nil element. On reading, the serializer builds a new
        ''' array sized to the children it found.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
        Public Property duengemittel() As duenger()
            Get
                Return Me.duengemittelField
            End Get
            Set
                Me.duengemittelField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One grazing record. None of its members has a Specified flag, so weidetierart and weidetage
    ''' are always written, while the two strings are omitted when Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class beweidung
        
        Private weidetierartField As weidetierart
        
        ''' <summary>
        ''' Decimal allows fractional grazing days, such as 2.5.
        ''' </summary>
        Private weidetageField As Decimal
        
        ''' <summary>
        ''' The animal count is kept as text, not as a number.
        ''' </summary>
        Private tieranzahlField As String
        
        Private bemerkungField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property weidetierart() As weidetierart
            Get
                Return Me.weidetierartField
            End Get
            Set
                Me.weidetierartField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property weidetage() As Decimal
            Get
                Return Me.weidetageField
            End Get
            Set
                Me.weidetageField = value
            End Set
        End Property
        
        ''' <summary>
        ''' DataType integer maps xs:integer onto a String, so callers must parse it themselves;
        ''' "12", for example, must be converted before any arithmetic.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer")>  _
        Public Property tieranzahl() As String
            Get
                Return Me.tieranzahlField
            End Get
            Set
                Me.tieranzahlField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property bemerkung() As String
            Get
                Return Me.bemerkungField
            End Get
            Set
                Me.bemerkungField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One soil analysis with nutrient contents, content classes, validity range, humus and pH.
    ''' Most numeric and date members are optional through Specified flags. analysedatum, gehaltp
    ''' and humusklasse have none, so they are always written.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class bodenuntersuchung
        
        ''' <summary>
        ''' No flag: the analysis date is always emitted, using DateTime's default value if never
        ''' set.
        ''' </summary>
        Private analysedatumField As System.DateTime
        
        Private analysenrField As String
        
        ''' <summary>
        ''' Lime requirement; written only while kalkbedarfFieldSpecified is True.
        ''' </summary>
        Private kalkbedarfField As Decimal
        
        Private kalkbedarfFieldSpecified As Boolean
        
        Private bodenartgruppeField As String
        
        ''' <summary>
        ''' K, K2O and easily available K are stored separately, each with its own flag, and this
        ''' class never converts one into another. Several of them can be specified at once.
        ''' </summary>
        Private gehaltkField As Decimal
        
        Private gehaltkFieldSpecified As Boolean
        
        Private gehaltk2oField As Decimal
        
        Private gehaltk2oFieldSpecified As Boolean
        
        Private gehaltkleichtField As Decimal
        
        Private gehaltkleichtFieldSpecified As Boolean
        
        ''' <summary>
        ''' Mg and MgO follow the same pattern as the K values, as independent optional elements.
        ''' </summary>
        Private gehaltmgField As Decimal
        
        Private gehaltmgFieldSpecified As Boolean
        
        Private gehaltmgoField As Decimal
        
        Private gehaltmgoFieldSpecified As Boolean
        
        ''' <summary>
        ''' Unlike gehaltp2o5 below, gehaltp has no flag, so &lt;gehalt-p&gt; is always written, as
        ''' 0 when unset.
        ''' </summary>
        Private gehaltpField As Decimal
        
        Private gehaltp2o5Field As Decimal
        
        Private gehaltp2o5FieldSpecified As Boolean
        
        ''' <summary>
        ''' Three fields share the gehaltsklasse type but map to separate elements: gehaltsklasse-k,
        ''' gehaltsklasse-mg and gehaltsklasse-p.
        ''' </summary>
        Private gehaltsklassekField As gehaltsklasse
        
        Private gehaltsklassekFieldSpecified As Boolean
        
        Private gehaltsklassemgField As gehaltsklasse
        
        Private gehaltsklassemgFieldSpecified As Boolean
        
        Private gehaltsklassepField As gehaltsklasse
        
        Private gehaltsklassepFieldSpecified As Boolean
        
        ''' <summary>
        ''' The validity dates are optional through their flags. This class does not check that
        ''' gueltigvon comes before gueltigbis.
        ''' </summary>
        Private gueltigbisField As System.DateTime
        
        Private gueltigbisFieldSpecified As Boolean
        
        Private gueltigvonField As System.DateTime
        
        Private gueltigvonFieldSpecified As Boolean
        
        Private humusgehaltField As Decimal
        
        Private humusgehaltFieldSpecified As Boolean
        
        ''' <summary>
        ''' No flag, so humusklasse is always written, even when only humusgehalt was supplied.
        ''' </summary>
        Private humusklasseField As humusklasse
        
        Private laborField As String
        
        ''' <summary>
        ''' pH value, optional through phwertFieldSpecified.
        ''' </summary>
        Private phwertField As Decimal
        
        Private phwertFieldSpecified As Boolean
        
        ''' <summary>
        ''' DataType date writes only the yyyy-MM-dd part. Any time of day is lost on a round trip,
        ''' and reading yields midnight.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
        Public Property analysedatum() As Date
            Get
                Return Me.analysedatumField
            End Get
            Set
                Me.analysedatumField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property analysenr() As String
            Get
                Return Me.analysenrField
            End Get
            Set
                Me.analysenrField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property kalkbedarf() As Decimal
            Get
                Return Me.kalkbedarfField
            End Get
            Set
                Me.kalkbedarfField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property kalkbedarfSpecified() As Boolean
            Get
                Return Me.kalkbedarfFieldSpecified
            End Get
            Set
                Me.kalkbedarfFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property bodenartgruppe() As String
            Get
                Return Me.bodenartgruppeField
            End Get
            Set
                Me.bodenartgruppeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The element names for the K values use lower-case hyphenated forms, which differ from
        ''' duenger's gehalt-P2O5 casing. XML names are case-sensitive, so gehalt-p2o5 here and
        ''' gehalt-P2O5 there are distinct elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("gehalt-k", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property gehaltk() As Decimal
            Get
                Return Me.gehaltkField
            End Get
            Set
                Me.gehaltkField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property gehaltkSpecified() As Boolean
            Get
                Return Me.gehaltkFieldSpecified
            End Get
            Set
                Me.gehaltkFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("gehalt-k2o", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property gehaltk2o() As Decimal
            Get
                Return Me.gehaltk2oField
            End Get
            Set
                Me.gehaltk2oField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property gehaltk2oSpecified() As Boolean
            Get
                Return Me.gehaltk2oFieldSpecified
            End Get
            Set
                Me.gehaltk2oFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("gehalt-k-leicht", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property gehaltkleicht() As Decimal
            Get
                Return Me.gehaltkleichtField
            End Get
            Set
                Me.gehaltkleichtField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property gehaltkleichtSpecified() As Boolean
            Get
                Return Me.gehaltkleichtFieldSpecified
            End Get
            Set
                Me.gehaltkleichtFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("gehalt-mg", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property gehaltmg() As Decimal
            Get
                Return Me.gehaltmgField
            End Get
            Set
                Me.gehaltmgField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property gehaltmgSpecified() As Boolean
            Get
                Return Me.gehaltmgFieldSpecified
            End Get
            Set
                Me.gehaltmgFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Element gehalt-mgo; emitted only when gehaltmgoSpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("gehalt-mgo", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property gehaltmgo() As Decimal
            Get
                Return Me.gehaltmgoField
            End Get
            Set
                Me.gehaltmgoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property gehaltmgoSpecified() As Boolean
            Get
                Return Me.gehaltmgoFieldSpecified
            End Get
            Set
                Me.gehaltmgoFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("gehalt-p", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property gehaltp() As Decimal
            Get
                Return Me.gehaltpField
            End Get
            Set
                Me.gehaltpField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Optional, unlike gehaltp. Set gehaltp2o5Specified to True so that this value reaches the
        ''' XML.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("gehalt-p2o5", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property gehaltp2o5() As Decimal
            Get
                Return Me.gehaltp2o5Field
            End Get
            Set
                Me.gehaltp2o5Field = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property gehaltp2o5Specified() As Boolean
            Get
                Return Me.gehaltp2o5FieldSpecified
            End Get
            Set
                Me.gehaltp2o5FieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Each content class is written only when its own Specified flag is True, independently of
        ''' the matching content value.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("gehaltsklasse-k", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property gehaltsklassek() As gehaltsklasse
            Get
                Return Me.gehaltsklassekField
            End Get
            Set
                Me.gehaltsklassekField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property gehaltsklassekSpecified() As Boolean
            Get
                Return Me.gehaltsklassekFieldSpecified
            End Get
            Set
                Me.gehaltsklassekFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("gehaltsklasse-mg", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property gehaltsklassemg() As gehaltsklasse
            Get
                Return Me.gehaltsklassemgField
            End Get
            Set
                Me.gehaltsklassemgField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property gehaltsklassemgSpecified() As Boolean
            Get
                Return Me.gehaltsklassemgFieldSpecified
            End Get
            Set
                Me.gehaltsklassemgFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("gehaltsklasse-p", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property gehaltsklassep() As gehaltsklasse
            Get
                Return Me.gehaltsklassepField
            End Get
            Set
                Me.gehaltsklassepField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property gehaltsklassepSpecified() As Boolean
            Get
                Return Me.gehaltsklassepFieldSpecified
            End Get
            Set
                Me.gehaltsklassepFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' gueltig-bis is written as an xs:date, like analysedatum, but only while
        ''' gueltigbisSpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("gueltig-bis", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
        Public Property gueltigbis() As Date
            Get
                Return Me.gueltigbisField
            End Get
            Set
                Me.gueltigbisField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property gueltigbisSpecified() As Boolean
            Get
                Return Me.gueltigbisFieldSpecified
            End Get
            Set
                Me.gueltigbisFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' gueltig-von, handled in the same way and under its own flag.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("gueltig-von", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
        Public Property gueltigvon() As Date
            Get
                Return Me.gueltigvonField
            End Get
            Set
                Me.gueltigvonField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property gueltigvonSpecified() As Boolean
            Get
                Return Me.gueltigvonFieldSpecified
            End Get
            Set
                Me.gueltigvonFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' The humus content is optional, while humusklasse right after it is not.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property humusgehalt() As Decimal
            Get
                Return Me.humusgehaltField
            End Get
            Set
                Me.humusgehaltField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property humusgehaltSpecified() As Boolean
            Get
                Return Me.humusgehaltFieldSpecified
            End Get
            Set
                Me.humusgehaltFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property humusklasse() As humusklasse
            Get
                Return Me.humusklasseField
            End Get
            Set
                Me.humusklasseField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property labor() As String
            Get
                Return Me.laborField
            End Get
            Set
                Me.laborField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Element name ph-wert; a value such as 6.3 is written as "6.3".
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ph-wert", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property phwert() As Decimal
            Get
                Return Me.phwertField
            End Get
            Set
                Me.phwertField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Must be True for ph-wert to appear, and it is True after reading a document that
        ''' contained that element.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property phwertSpecified() As Boolean
            Get
                Return Me.phwertFieldSpecified
            End Get
            Set
                Me.phwertFieldSpecified = value
            End Set
        End Property
    End Class
    
End Namespace
