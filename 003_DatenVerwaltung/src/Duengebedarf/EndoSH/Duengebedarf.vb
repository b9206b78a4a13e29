' Defines the classes that XmlSerializer reads from and writes to nested XML. A schlag holds an
' optional anbaukeineaufzeichnungspflicht and arrays of anbau, bodenuntersuchung and beweidung
' entries. Each anbau holds one anbauDuengungen wrapper. That wrapper and
' anbaukeineaufzeichnungspflicht each carry an array of duengung. Every property only gets or sets
' its backing field; the attributes alone decide element names, nesting and data types. Optional
' value-typed elements have XxxSpecified flags, which callers set together with the value before
' writing and check after reading.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Duengebedarf.EndoSH
    ''' <summary>
    ''' Maps one anbau entry. XmlSerializer needs the implicit public parameterless constructor, so
    ''' any constructor added with parameters must come with a parameterless one. Elements are read
    ''' by name but written in property declaration order, so reordering properties changes the
    ''' written sequence, which a schema-validating consumer may reject. DebuggerStepThrough makes
    ''' the debugger step over all these accessors.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code")>
    Public Class anbau

        ''' <summary>
        ''' Reaches the XML only while aussaatterminFieldSpecified is True; assigning a value alone
        ''' does not make the element appear.
        ''' </summary>
        Private aussaatterminField As aussaattermin

        ''' <summary>
        ''' False on a new instance. XmlSerializer sets it True when it reads an aussaattermin
        ''' element, and checks it before writing one.
        ''' </summary>
        Private aussaatterminFieldSpecified As Boolean

        Private anbauimfremdbetriebField As Boolean

        Private anbauimfremdbetriebFieldSpecified As Boolean

        ''' <summary>
        ''' Decimal starts at 0, so without nnachtraeglicheumstaendeFieldSpecified a read value of 0
        ''' and a missing element would look the same.
        ''' </summary>
        Private nnachtraeglicheumstaendeField As Decimal

        Private nnachtraeglicheumstaendeFieldSpecified As Boolean

        ''' <summary>
        ''' String with no Specified partner: Nothing omits the element on write and remains Nothing
        ''' when the element is absent on read.
        ''' </summary>
        Private nnachtraeglicheumstaendeinfoField As String

        ''' <summary>
        ''' Reading &lt;n-min&gt;42.5&lt;/n-min&gt; stores 42.5 and sets nminFieldSpecified True.
        ''' Decimals use the invariant XML format, so text such as 42,5 makes deserialization fail.
        ''' </summary>
        Private nminField As Decimal

        Private nminFieldSpecified As Boolean

        ''' <summary>
        ''' xs:boolean accepts true, false, 1 or 0 on read; writing always produces true or false.
        ''' </summary>
        Private nminprobein4wochennacheinarbeitungvorkulturField As Boolean

        Private nminprobein4wochennacheinarbeitungvorkulturFieldSpecified As Boolean

        ''' <summary>
        ''' Held apart from mistduengungnausnutzungausherbstduengungField; the two are separate
        ''' optional elements, and nothing in this class combines or compares them.
        ''' </summary>
        Private nausnutzungausherbstduengungField As Decimal

        Private nausnutzungausherbstduengungFieldSpecified As Boolean

        Private mistduengungnausnutzungausherbstduengungField As Decimal

        Private mistduengungnausnutzungausherbstduengungFieldSpecified As Boolean

        ''' <summary>
        ''' Optional; a caller that sets p2o5abfuhr to 0 must also set p2o5abfuhrSpecified for the
        ''' zero to be written.
        ''' </summary>
        Private p2o5abfuhrField As Decimal

        Private p2o5abfuhrFieldSpecified As Boolean

        ''' <summary>
        ''' Optional here, unlike schlag.flaeche, which has no Specified flag and is always written.
        ''' </summary>
        Private anbauflaecheField As Decimal

        Private anbauflaecheFieldSpecified As Boolean

        ''' <summary>
        ''' Free text with no DataType, so the serializer checks no format or range.
        ''' </summary>
        Private bezugszeitraumField As String

        Private ernterueckstandField As ernterueckstand

        Private ernterueckstandFieldSpecified As Boolean

        ''' <summary>
        ''' Same Specified pattern: ertrag = 0 with the flag False writes no ertrag element at all.
        ''' </summary>
        Private ertragField As Decimal

        Private ertragFieldSpecified As Boolean

        ''' <summary>
        ''' fruchtart and fruchtartbezeichnung are independent strings; this class keeps no link or
        ''' consistency between them.
        ''' </summary>
        Private fruchtartField As String

        Private fruchtartbezeichnungField As String

        Private fruchtklasseField As fruchtklasse

        Private fruchtklasseFieldSpecified As Boolean

        ''' <summary>
        ''' Integer, so on read any text outside the Int32 range or not a whole number fails
        ''' deserialization. lfdnr and vorkulturlfdnr, by contrast, are kept as text.
        ''' </summary>
        Private kulturfolgeField As Integer

        Private kulturfolgeFieldSpecified As Boolean

        ''' <summary>
        ''' Plain string with no DataType, so any text round-trips unchanged.
        ''' </summary>
        Private leguminosenanteilField As String

        Private rpgehaltprozentField As Decimal

        Private rpgehaltprozentFieldSpecified As Boolean

        ''' <summary>
        ''' vorfruchtart and gartenbauvorfrucht are separate optional strings, and either may be
        ''' Nothing on its own.
        ''' </summary>
        Private vorfruchtartField As String

        Private gartenbauvorfruchtField As String

        Private folieField As Boolean

        Private folieFieldSpecified As Boolean

        ''' <summary>
        ''' Written as xs:date, year-month-day only. A time of day set in code is dropped on write
        ''' and reads back as midnight.
        ''' </summary>
        Private beginnanbausatzField As Date

        Private beginnanbausatzFieldSpecified As Boolean

        ''' <summary>
        ''' Same date-only mapping as beginnanbausatz, with its own independent Specified flag.
        ''' </summary>
        Private gueltigkeitbeisatzweisemanbauField As Date

        Private gueltigkeitbeisatzweisemanbauFieldSpecified As Boolean

        Private nminprobenahmetiefeField As Decimal

        Private nminprobenahmetiefeFieldSpecified As Boolean

        ''' <summary>
        ''' Mapped to xs:integer but held as a String, so the value is written as given and is not
        ''' parsed into a number here. This class resolves no reference between this value and any
        ''' lfdnr.
        ''' </summary>
        Private vorkulturlfdnrField As String

        ''' <summary>
        ''' Same text-as-integer mapping as vorkulturlfdnr. Uniqueness across the anbauten array is
        ''' not enforced here.
        ''' </summary>
        Private lfdnrField As String

        ''' <summary>
        ''' A single wrapper object rather than an array. Nothing writes no duengungen element,
        ''' which differs from a wrapper whose duengung array is empty.
        ''' </summary>
        Private duengungenField As anbauDuengungen

        ''' <summary>
        ''' With no name given, the element name is the property name, aussaattermin; renaming the
        ''' property renames the XML element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property aussaattermin() As aussaattermin
            Get
                Return Me.aussaatterminField
            End Get
            Set
                Me.aussaatterminField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the flag out of the XML. XmlSerializer still pairs it with aussaattermin
        ''' through the name + Specified pattern, so renaming either property breaks the pairing.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property aussaatterminSpecified() As Boolean
            Get
                Return Me.aussaatterminFieldSpecified
            End Get
            Set
                Me.aussaatterminFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' The explicit name lets the XML use hyphens; renaming the VB property leaves the element
        ''' name anbau-im-fremdbetrieb unchanged.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("anbau-im-fremdbetrieb", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property anbauimfremdbetrieb() As Boolean
            Get
                Return Me.anbauimfremdbetriebField
            End Get
            Set
                Me.anbauimfremdbetriebField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property anbauimfremdbetriebSpecified() As Boolean
            Get
                Return Me.anbauimfremdbetriebFieldSpecified
            End Get
            Set
                Me.anbauimfremdbetriebFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Written only when nnachtraeglicheumstaendeSpecified is True; the companion info text
        ''' below is written whenever it is not Nothing, independent of this flag.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("n-nachtraegliche-umstaende", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property nnachtraeglicheumstaende() As Decimal
            Get
                Return Me.nnachtraeglicheumstaendeField
            End Get
            Set
                Me.nnachtraeglicheumstaendeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property nnachtraeglicheumstaendeSpecified() As Boolean
            Get
                Return Me.nnachtraeglicheumstaendeFieldSpecified
            End Get
            Set
                Me.nnachtraeglicheumstaendeFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("n-nachtraegliche-umstaende-info", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property nnachtraeglicheumstaendeinfo() As String
            Get
                Return Me.nnachtraeglicheumstaendeinfoField
            End Get
            Set
                Me.nnachtraeglicheumstaendeinfoField = value
            End Set
        End Property

        ''' <summary>
        ''' A negative or zero value is accepted as is; no range check exists in this accessor.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("n-min", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property nmin() As Decimal
            Get
                Return Me.nminField
            End Get
            Set
                Me.nminField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property nminSpecified() As Boolean
            Get
                Return Me.nminFieldSpecified
            End Get
            Set
                Me.nminFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("n-min-probe-in-4-wochen-nach-einarbeitung-vorkultur", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property nminprobein4wochennacheinarbeitungvorkultur() As Boolean
            Get
                Return Me.nminprobein4wochennacheinarbeitungvorkulturField
            End Get
            Set
                Me.nminprobein4wochennacheinarbeitungvorkulturField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property nminprobein4wochennacheinarbeitungvorkulturSpecified() As Boolean
            Get
                Return Me.nminprobein4wochennacheinarbeitungvorkulturFieldSpecified
            End Get
            Set
                Me.nminprobein4wochennacheinarbeitungvorkulturFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("n-ausnutzung-aus-herbstduengung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property nausnutzungausherbstduengung() As Decimal
            Get
                Return Me.nausnutzungausherbstduengungField
            End Get
            Set
                Me.nausnutzungausherbstduengungField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property nausnutzungausherbstduengungSpecified() As Boolean
            Get
                Return Me.nausnutzungausherbstduengungFieldSpecified
            End Get
            Set
                Me.nausnutzungausherbstduengungFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Element name differs from the property only by hyphens; XML that uses a different
        ''' spelling is silently ignored on read and leaves the value at 0 and the flag False.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("mistduengung-n-ausnutzung-aus-herbstduengung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property mistduengungnausnutzungausherbstduengung() As Decimal
            Get
                Return Me.mistduengungnausnutzungausherbstduengungField
            End Get
            Set
                Me.mistduengungnausnutzungausherbstduengungField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property mistduengungnausnutzungausherbstduengungSpecified() As Boolean
            Get
                Return Me.mistduengungnausnutzungausherbstduengungFieldSpecified
            End Get
            Set
                Me.mistduengungnausnutzungausherbstduengungFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("p2o5-abfuhr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property p2o5abfuhr() As Decimal
            Get
                Return Me.p2o5abfuhrField
            End Get
            Set
                Me.p2o5abfuhrField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property p2o5abfuhrSpecified() As Boolean
            Get
                Return Me.p2o5abfuhrFieldSpecified
            End Get
            Set
                Me.p2o5abfuhrFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' No explicit name, so the element is anbauflaeche exactly as spelled here.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property anbauflaeche() As Decimal
            Get
                Return Me.anbauflaecheField
            End Get
            Set
                Me.anbauflaecheField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property anbauflaecheSpecified() As Boolean
            Get
                Return Me.anbauflaecheFieldSpecified
            End Get
            Set
                Me.anbauflaecheFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property bezugszeitraum() As String
            Get
                Return Me.bezugszeitraumField
            End Get
            Set
                Me.bezugszeitraumField = value
            End Set
        End Property

        ''' <summary>
        ''' Paired with ernterueckstandSpecified; leaving the flag False suppresses the element even
        ''' after a value is assigned.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property ernterueckstand() As ernterueckstand
            Get
                Return Me.ernterueckstandField
            End Get
            Set
                Me.ernterueckstandField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property ernterueckstandSpecified() As Boolean
            Get
                Return Me.ernterueckstandFieldSpecified
            End Get
            Set
                Me.ernterueckstandFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property ertrag() As Decimal
            Get
                Return Me.ertragField
            End Get
            Set
                Me.ertragField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property ertragSpecified() As Boolean
            Get
                Return Me.ertragFieldSpecified
            End Get
            Set
                Me.ertragFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property fruchtart() As String
            Get
                Return Me.fruchtartField
            End Get
            Set
                Me.fruchtartField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("fruchtart-bezeichnung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property fruchtartbezeichnung() As String
            Get
                Return Me.fruchtartbezeichnungField
            End Get
            Set
                Me.fruchtartbezeichnungField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property fruchtklasse() As fruchtklasse
            Get
                Return Me.fruchtklasseField
            End Get
            Set
                Me.fruchtklasseField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property fruchtklasseSpecified() As Boolean
            Get
                Return Me.fruchtklasseFieldSpecified
            End Get
            Set
                Me.fruchtklasseFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Written as a plain integer; with kulturfolgeSpecified False a stored value such as 3 is
        ''' still not emitted.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property kulturfolge() As Integer
            Get
                Return Me.kulturfolgeField
            End Get
            Set
                Me.kulturfolgeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property kulturfolgeSpecified() As Boolean
            Get
                Return Me.kulturfolgeFieldSpecified
            End Get
            Set
                Me.kulturfolgeFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property leguminosenanteil() As String
            Get
                Return Me.leguminosenanteilField
            End Get
            Set
                Me.leguminosenanteilField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("rp-gehalt-prozent", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property rpgehaltprozent() As Decimal
            Get
                Return Me.rpgehaltprozentField
            End Get
            Set
                Me.rpgehaltprozentField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property rpgehaltprozentSpecified() As Boolean
            Get
                Return Me.rpgehaltprozentFieldSpecified
            End Get
            Set
                Me.rpgehaltprozentFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property vorfruchtart() As String
            Get
                Return Me.vorfruchtartField
            End Get
            Set
                Me.vorfruchtartField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("gartenbau-vorfrucht", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property gartenbauvorfrucht() As String
            Get
                Return Me.gartenbauvorfruchtField
            End Get
            Set
                Me.gartenbauvorfruchtField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property folie() As Boolean
            Get
                Return Me.folieField
            End Get
            Set
                Me.folieField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property folieSpecified() As Boolean
            Get
                Return Me.folieFieldSpecified
            End Get
            Set
                Me.folieFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' DataType date changes only the XML text form; the property stays a full Date in code.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("beginn-anbausatz", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>
        Public Property beginnanbausatz() As Date
            Get
                Return Me.beginnanbausatzField
            End Get
            Set
                Me.beginnanbausatzField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property beginnanbausatzSpecified() As Boolean
            Get
                Return Me.beginnanbausatzFieldSpecified
            End Get
            Set
                Me.beginnanbausatzFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("gueltigkeit-bei-satzweisem-anbau", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>
        Public Property gueltigkeitbeisatzweisemanbau() As Date
            Get
                Return Me.gueltigkeitbeisatzweisemanbauField
            End Get
            Set
                Me.gueltigkeitbeisatzweisemanbauField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property gueltigkeitbeisatzweisemanbauSpecified() As Boolean
            Get
                Return Me.gueltigkeitbeisatzweisemanbauFieldSpecified
            End Get
            Set
                Me.gueltigkeitbeisatzweisemanbauFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("nmin-probenahmetiefe", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property nminprobenahmetiefe() As Decimal
            Get
                Return Me.nminprobenahmetiefeField
            End Get
            Set
                Me.nminprobenahmetiefeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property nminprobenahmetiefeSpecified() As Boolean
            Get
                Return Me.nminprobenahmetiefeFieldSpecified
            End Get
            Set
                Me.nminprobenahmetiefeFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' DataType integer on a String property maps the text to xs:integer without converting it
        ''' to a number in this class.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("vorkultur-lfd-nr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer")>
        Public Property vorkulturlfdnr() As String
            Get
                Return Me.vorkulturlfdnrField
            End Get
            Set
                Me.vorkulturlfdnrField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("lfd-nr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer")>
        Public Property lfdnr() As String
            Get
                Return Me.lfdnrField
            End Get
            Set
                Me.lfdnrField = value
            End Set
        End Property

        ''' <summary>
        ''' No Specified flag, because a reference value Nothing already means the element is
        ''' absent.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property duengungen() As anbauDuengungen
            Get
                Return Me.duengungenField
            End Get
            Set
                Me.duengungenField = value
            End Set
        End Property


    End Class


    ''' <summary>
    ''' AnonymousType marks this as the inline type of anbau's duengungen element, so the schema
    ''' gives it no type name of its own.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
    Public Class anbauDuengungen

        ''' <summary>
        ''' Mapped with XmlElement rather than XmlArray, so each duengung appears directly as a
        ''' repeated child of duengungen with no inner wrapper. On read the serializer gathers all
        ''' such children into this array.
        ''' </summary>
        Private duengungField() As duengung

        ''' <summary>
        ''' The class enforces no relation between this flag and the duengung array; both can be set
        ''' together.
        ''' </summary>
        Private keineaktiveduengungField As Boolean

        Private keineaktiveduengungFieldSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute("duengung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property duengung() As duengung()
            Get
                Return Me.duengungField
            End Get
            Set
                Me.duengungField = value
            End Set
        End Property

        ''' <summary>
        ''' Declared after duengung, so on write all duengung elements come before
        ''' keine-aktive-duengung.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("keine-aktive-duengung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property keineaktiveduengung() As Boolean
            Get
                Return Me.keineaktiveduengungField
            End Get
            Set
                Me.keineaktiveduengungField = value
            End Set
        End Property

        ''' <summary>
        ''' Only when this is True is keine-aktive-duengung written, even if the Boolean itself is
        ''' True.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property keineaktiveduengungSpecified() As Boolean
            Get
                Return Me.keineaktiveduengungFieldSpecified
            End Get
            Set
                Me.keineaktiveduengungFieldSpecified = value
            End Set
        End Property


    End Class


    ''' <summary>
    ''' One fertiliser application. The same type serves the items under anbauDuengungen and under
    ''' anbaukeineaufzeichnungspflicht, so a change here affects both places.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code")>
    Public Class duengung

        ''' <summary>
        ''' duengerbezeichnung and duengerbezeichnungbetrieb are separate optional strings, each
        ''' omitted when Nothing.
        ''' </summary>
        Private duengerbezeichnungField As String

        Private duengerbezeichnungbetriebField As String

        ''' <summary>
        ''' No Specified flag, so this element is always written; an instance whose value was never
        ''' set still writes the type's default.
        ''' </summary>
        Private naehrstofftraegerartField As naehrstofftraegerart

        ''' <summary>
        ''' Always written; an unset quantity appears as 0 instead of being left out.
        ''' </summary>
        Private mengeineinheitnaehrstofftraegerprohaField As Decimal

        ''' <summary>
        ''' Always written as xs:date. An unassigned field writes the default Date value, so callers
        ''' should set it before serializing.
        ''' </summary>
        Private aufbringdatumField As Date

        ''' <summary>
        ''' The only optional value in duengung; it is written when mistduengungFieldSpecified is
        ''' True.
        ''' </summary>
        Private mistduengungField As Boolean

        Private mistduengungFieldSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute("duenger-bezeichnung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property duengerbezeichnung() As String
            Get
                Return Me.duengerbezeichnungField
            End Get
            Set
                Me.duengerbezeichnungField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("duenger-bezeichnung-betrieb", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property duengerbezeichnungbetrieb() As String
            Get
                Return Me.duengerbezeichnungbetriebField
            End Get
            Set
                Me.duengerbezeichnungbetriebField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property naehrstofftraegerart() As naehrstofftraegerart
            Get
                Return Me.naehrstofftraegerartField
            End Get
            Set
                Me.naehrstofftraegerartField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("menge-in-einheit-naehrstofftraeger-pro-ha", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property mengeineinheitnaehrstofftraegerproha() As Decimal
            Get
                Return Me.mengeineinheitnaehrstofftraegerprohaField
            End Get
            Set
                Me.mengeineinheitnaehrstofftraegerprohaField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>
        Public Property aufbringdatum() As Date
            Get
                Return Me.aufbringdatumField
            End Get
            Set
                Me.aufbringdatumField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property mistduengung() As Boolean
            Get
                Return Me.mistduengungField
            End Get
            Set
                Me.mistduengungField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property mistduengungSpecified() As Boolean
            Get
                Return Me.mistduengungFieldSpecified
            End Get
            Set
                Me.mistduengungFieldSpecified = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' TypeName renames only the schema type; the element name used inside schlag comes from the
    ''' attribute on schlag.anbaukeineaufzeichnungspflicht.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="anbau-keine-aufzeichnungspflicht")>
    Public Class anbaukeineaufzeichnungspflicht

        ''' <summary>
        ''' Mapped to xs:integer but stored as text, like schlag.schlagnummer.
        ''' </summary>
        Private kulturcodeField As String

        Private bezeichnungField As String

        ''' <summary>
        ''' Serialized through a wrapper element, unlike anbauDuengungen.duengung, which has no
        ''' wrapper.
        ''' </summary>
        Private duengungenkeineaufzeichnungspflichtField() As duengung

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer")>
        Public Property kulturcode() As String
            Get
                Return Me.kulturcodeField
            End Get
            Set
                Me.kulturcodeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property bezeichnung() As String
            Get
                Return Me.bezeichnungField
            End Get
            Set
                Me.bezeichnungField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlArray writes the wrapper element duengungen-keine-aufzeichnungspflicht. XmlArrayItem
        ''' without a name gives each child the type name duengung. IsNullable False means Nothing
        ''' entries get no xsi:nil markup. Nothing for the whole array omits the wrapper, while an
        ''' empty array writes an empty wrapper.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute("duengungen-keine-aufzeichnungspflicht", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
         System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)>
        Public Property duengungenkeineaufzeichnungspflicht() As duengung()
            Get
                Return Me.duengungenkeineaufzeichnungspflichtField
            End Get
            Set
                Me.duengungenkeineaufzeichnungspflichtField = value
            End Set
        End Property


    End Class

    ''' <summary>
    ''' Top-level class of this hierarchy. Its three arrays are each written inside their own
    ''' wrapper element, and its optional values use the same Specified pattern as anbau.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code")>
    Public Class schlag

        ''' <summary>
        ''' Held as text under an xs:integer mapping; the class does not check that it holds digits.
        ''' </summary>
        Private schlagnummerField As String

        Private schlagnameField As String

        ''' <summary>
        ''' A single optional child object, omitted from the XML when Nothing.
        ''' </summary>
        Private anbaukeineaufzeichnungspflichtField As anbaukeineaufzeichnungspflicht

        Private naturraumField As naturraum

        Private naturraumFieldSpecified As Boolean

        ''' <summary>
        ''' Integer with a Specified flag; eucode = 0 and eucodeFieldSpecified False together
        ''' produce no eu-code element.
        ''' </summary>
        Private eucodeField As Integer

        Private eucodeFieldSpecified As Boolean

        ''' <summary>
        ''' No Specified flag, so flaeche is always written and reads as 0 when the element is
        ''' missing.
        ''' </summary>
        Private flaecheField As Decimal

        Private flikField As String

        ''' <summary>
        ''' Optional Decimal; nothing in this class compares it with any amount in the anbauten
        ''' entries.
        ''' </summary>
        Private nrestriktionkgprohaField As Decimal

        Private nrestriktionkgprohaFieldSpecified As Boolean

        ''' <summary>
        ''' nkulisse and pkulisse are separate optional Booleans, each needing its own Specified
        ''' flag to be written as false.
        ''' </summary>
        Private nkulisseField As Boolean

        Private nkulisseFieldSpecified As Boolean

        Private pkulisseField As Boolean

        Private pkulisseFieldSpecified As Boolean

        ''' <summary>
        ''' The three compost amounts are separate optional values, each with its own flag; setting
        ''' one does not set or sum the others.
        ''' </summary>
        Private nkompostvordreijahrenField As Decimal

        Private nkompostvordreijahrenFieldSpecified As Boolean

        Private nkompostvoreinemjahrField As Decimal

        Private nkompostvoreinemjahrFieldSpecified As Boolean

        Private nkompostvorzweijahrenField As Decimal

        Private nkompostvorzweijahrenFieldSpecified As Boolean

        Private norgduengungvorjahrField As Decimal

        Private norgduengungvorjahrFieldSpecified As Boolean

        ''' <summary>
        ''' No Specified flag, so nutzungsart is always written, even when left at its default.
        ''' </summary>
        Private nutzungsartField As nutzungsart

        ''' <summary>
        ''' The three arrays below stay Nothing until assigned or read. Code that loops over them
        ''' must handle Nothing, because an absent wrapper element leaves the array unset.
        ''' </summary>
        Private anbautenField() As anbau

        Private bodenuntersuchungenField() As bodenuntersuchung

        Private beweidungenField() As beweidung

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer")>
        Public Property schlagnummer() As String
            Get
                Return Me.schlagnummerField
            End Get
            Set
                Me.schlagnummerField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property schlagname() As String
            Get
                Return Me.schlagnameField
            End Get
            Set
                Me.schlagnameField = value
            End Set
        End Property


        ''' <summary>
        ''' Uses XmlElement, the short form of XmlElementAttribute; the given name sets the element
        ''' name regardless of the type's TypeName.
        ''' </summary>
        <System.Xml.Serialization.XmlElement("anbau-keine-aufzeichnungspflicht", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property anbaukeineaufzeichnungspflicht() As anbaukeineaufzeichnungspflicht
            Get
                Return Me.anbaukeineaufzeichnungspflichtField
            End Get
            Set
                Me.anbaukeineaufzeichnungspflichtField = value
            End Set
        End Property


        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property naturraum() As naturraum
            Get
                Return Me.naturraumField
            End Get
            Set
                Me.naturraumField = value
            End Set
        End Property

        ''' <summary>
        ''' Without this flag set True, a naturraum value assigned in code is never written.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property naturraumSpecified() As Boolean
            Get
                Return Me.naturraumFieldSpecified
            End Get
            Set
                Me.naturraumFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("eu-code", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property eucode() As Integer
            Get
                Return Me.eucodeField
            End Get
            Set
                Me.eucodeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property eucodeSpecified() As Boolean
            Get
                Return Me.eucodeFieldSpecified
            End Get
            Set
                Me.eucodeFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property flaeche() As Decimal
            Get
                Return Me.flaecheField
            End Get
            Set
                Me.flaecheField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property flik() As String
            Get
                Return Me.flikField
            End Get
            Set
                Me.flikField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("n-restriktion-kg-pro-ha", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property nrestriktionkgproha() As Decimal
            Get
                Return Me.nrestriktionkgprohaField
            End Get
            Set
                Me.nrestriktionkgprohaField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property nrestriktionkgprohaSpecified() As Boolean
            Get
                Return Me.nrestriktionkgprohaFieldSpecified
            End Get
            Set
                Me.nrestriktionkgprohaFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("n-kulisse", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property nkulisse() As Boolean
            Get
                Return Me.nkulisseField
            End Get
            Set
                Me.nkulisseField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property nkulisseSpecified() As Boolean
            Get
                Return Me.nkulisseFieldSpecified
            End Get
            Set
                Me.nkulisseFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("p-kulisse", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property pkulisse() As Boolean
            Get
                Return Me.pkulisseField
            End Get
            Set
                Me.pkulisseField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property pkulisseSpecified() As Boolean
            Get
                Return Me.pkulisseFieldSpecified
            End Get
            Set
                Me.pkulisseFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("n-kompost-vor-drei-jahren", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property nkompostvordreijahren() As Decimal
            Get
                Return Me.nkompostvordreijahrenField
            End Get
            Set
                Me.nkompostvordreijahrenField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property nkompostvordreijahrenSpecified() As Boolean
            Get
                Return Me.nkompostvordreijahrenFieldSpecified
            End Get
            Set
                Me.nkompostvordreijahrenFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("n-kompost-vor-einem-jahr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property nkompostvoreinemjahr() As Decimal
            Get
                Return Me.nkompostvoreinemjahrField
            End Get
            Set
                Me.nkompostvoreinemjahrField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property nkompostvoreinemjahrSpecified() As Boolean
            Get
                Return Me.nkompostvoreinemjahrFieldSpecified
            End Get
            Set
                Me.nkompostvoreinemjahrFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("n-kompost-vor-zwei-jahren", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property nkompostvorzweijahren() As Decimal
            Get
                Return Me.nkompostvorzweijahrenField
            End Get
            Set
                Me.nkompostvorzweijahrenField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property nkompostvorzweijahrenSpecified() As Boolean
            Get
                Return Me.nkompostvorzweijahrenFieldSpecified
            End Get
            Set
                Me.nkompostvorzweijahrenFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("n-org-duengung-vorjahr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property norgduengungvorjahr() As Decimal
            Get
                Return Me.norgduengungvorjahrField
            End Get
            Set
                Me.norgduengungvorjahrField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property norgduengungvorjahrSpecified() As Boolean
            Get
                Return Me.norgduengungvorjahrFieldSpecified
            End Get
            Set
                Me.norgduengungvorjahrFieldSpecified = value
            End Set
        End Property


        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property nutzungsart() As nutzungsart
            Get
                Return Me.nutzungsartField
            End Get
            Set
                Me.nutzungsartField = value
            End Set
        End Property

        ''' <summary>
        ''' Written as an anbauten wrapper holding one anbau element per entry. The item name comes
        ''' from the type name, so renaming the anbau class renames every item element.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
         System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)>
        Public Property anbauten() As anbau()
            Get
                Return Me.anbautenField
            End Get
            Set
                Me.anbautenField = value
            End Set
        End Property

        ''' <summary>
        ''' Same wrapper-and-item mapping as anbauten, with item elements named bodenuntersuchung
        ''' after their type.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
         System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)>
        Public Property bodenuntersuchungen() As bodenuntersuchung()
            Get
                Return Me.bodenuntersuchungenField
            End Get
            Set
                Me.bodenuntersuchungenField = value
            End Set
        End Property

        ''' <summary>
        ''' Same mapping again, with each item written as a beweidung element inside the beweidungen
        ''' wrapper; IsNullable False means Nothing entries get no xsi:nil markup.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
         System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)>
        Public Property beweidungen() As beweidung()
            Get
                Return Me.beweidungenField
            End Get
            Set
                Me.beweidungenField = value
            End Set
        End Property

    End Class
End Namespace
