' Defines the classes that XmlSerializer maps to and from the XML record of one field plot. A
' schlag holds plot attributes plus arrays of anbau, bodenuntersuchung and beweidung entries. Each
' anbau carries an anbauDuengungen block of duengung entries, and anbaukeineaufzeichnungspflicht
' keeps its own duengung list. No class holds logic; each property just reads and writes one
' private field. For optional value members the serializer uses the paired, XmlIgnore'd Specified
' flag, so code that fills these objects must set both the value and its flag.
Option Strict Off
Option Explicit On

Namespace Duengebedarf.EnniDBE2022
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class anbau
    
    ''' <summary>
    ''' Backing store for aussaattermin. It reaches the XML only while aussaatterminFieldSpecified
    ''' is True, so a value left here with the flag False is dropped without any error when the
    ''' object is serialized.
    ''' </summary>
    Private aussaatterminField As aussaattermin
    
    Private aussaatterminFieldSpecified As Boolean
    
    ''' <summary>
    ''' A Boolean with a Specified flag gives three XML states: element absent (flag False), written
    ''' as false, or written as true. The Boolean default False on its own could not tell absent
    ''' from false.
    ''' </summary>
    Private anbauimfremdbetriebField As Boolean
    
    Private anbauimfremdbetriebFieldSpecified As Boolean
    
    ''' <summary>
    ''' Decimal keeps values such as 12.5 exact through a write and read cycle, which a Double would
    ''' not guarantee.
    ''' </summary>
    Private nnachtraeglicheumstaendeField As Decimal
    
    Private nnachtraeglicheumstaendeFieldSpecified As Boolean
    
    ''' <summary>
    ''' String members carry no Specified flag. A Nothing value is omitted on write, and a missing
    ''' element leaves the field Nothing on read.
    ''' </summary>
    Private nnachtraeglicheumstaendeinfoField As String
    
    Private nminField As Decimal
    
    Private nminFieldSpecified As Boolean
    
    Private nminvormehrals4wochenField As Decimal
    
    Private nminvormehrals4wochenFieldSpecified As Boolean
    
    Private nminprobein4wochennacheinarbeitungvorkulturField As Boolean
    
    Private nminprobein4wochennacheinarbeitungvorkulturFieldSpecified As Boolean
    
    Private nausnutzungausherbstduengungField As Decimal
    
    Private nausnutzungausherbstduengungFieldSpecified As Boolean
    
    Private mistduengungnausnutzungausherbstduengungField As Decimal
    
    Private mistduengungnausnutzungausherbstduengungFieldSpecified As Boolean
    
    Private p2o5abfuhrField As Decimal
    
    Private p2o5abfuhrFieldSpecified As Boolean
    
    ''' <summary>
    ''' Area of this cultivation entry, stored separately from schlag.flaeche. No code here keeps
    ''' the two consistent.
    ''' </summary>
    Private anbauflaecheField As Decimal
    
    Private anbauflaecheFieldSpecified As Boolean
    
    Private bezugszeitraumField As String
    
    ''' <summary>
    ''' Has a Specified companion like the Decimal and Boolean members, so it is written only when
    ''' ernterueckstandFieldSpecified is True.
    ''' </summary>
    Private ernterueckstandField As ernterueckstand
    
    Private ernterueckstandFieldSpecified As Boolean
    
    Private ertragField As Decimal
    
    Private ertragFieldSpecified As Boolean
    
    Private fruchtartField As String
    
    Private fruchtartbezeichnungField As String
    
    Private fruchtklasseField As fruchtklasse
    
    Private fruchtklasseFieldSpecified As Boolean
    
    ''' <summary>
    ''' Integer maps to xs:int, so an XML value outside the Int32 range makes deserialization fail.
    ''' The String-backed lfdnr fields below avoid that limit.
    ''' </summary>
    Private kulturfolgeField As Integer
    
    Private kulturfolgeFieldSpecified As Boolean
    
    Private leguminosenanteilField As String
    
    Private rpgehaltprozentField As Decimal
    
    Private rpgehaltprozentFieldSpecified As Boolean
    
    Private vorfruchtartField As String
    
    Private gartenbauvorfruchtField As String
    
    Private folieField As Boolean
    
    Private folieFieldSpecified As Boolean
    
    ''' <summary>
    ''' Dates have no null state. Without beginnanbausatzFieldSpecified an unset value
    ''' (Date.MinValue) could not be told apart from a real date.
    ''' </summary>
    Private beginnanbausatzField As Date
    
    Private beginnanbausatzFieldSpecified As Boolean
    
    Private gueltigkeitbeisatzweisemanbauField As Date
    
    Private gueltigkeitbeisatzweisemanbauFieldSpecified As Boolean
    
    Private nminprobenahmetiefeField As Decimal
    
    Private nminprobenahmetiefeFieldSpecified As Boolean
    
    ''' <summary>
    ''' Kept as text although the schema type is xs:integer. No .NET integer conversion or range
    ''' applies, and no code here checks that it matches the lfdnr of another anbau.
    ''' </summary>
    Private vorkulturlfdnrField As String
    
    Private lfdnrField As String
    
    ''' <summary>
    ''' A reference with no Specified flag: Nothing omits the whole duengungen element, and a
    ''' missing element leaves this Nothing after reading.
    ''' </summary>
    Private duengungenField As anbauDuengungen
    
    ''' <summary>
    ''' Form Unqualified writes the element without a namespace prefix. With no name given, the
    ''' element name is the property name, so renaming this property changes the XML.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property aussaattermin() As aussaattermin
        Get
            Return Me.aussaatterminField
        End Get
        Set
            Me.aussaatterminField = value
        End Set
    End Property
    
    ''' <summary>
    ''' XmlIgnore keeps the flag itself out of the XML. XmlSerializer matches it to aussaattermin by
    ''' the property name followed by Specified and uses it as that element's presence switch,
    ''' setting it to True when the element is read.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property aussaatterminSpecified() As Boolean
        Get
            Return Me.aussaatterminFieldSpecified
        End Get
        Set
            Me.aussaatterminFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' The explicit name anbau-im-fremdbetrieb decouples the element from the VB name. Renaming the
    ''' property leaves the XML unchanged, but editing this string changes the element name.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("anbau-im-fremdbetrieb", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property anbauimfremdbetrieb() As Boolean
        Get
            Return Me.anbauimfremdbetriebField
        End Get
        Set
            ' Assigning the value does not touch anbauimfremdbetriebSpecified. Example: setting
            ' True while the flag stays False produces no anbau-im-fremdbetrieb element at all.
            Me.anbauimfremdbetriebField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property anbauimfremdbetriebSpecified() As Boolean
        Get
            Return Me.anbauimfremdbetriebFieldSpecified
        End Get
        Set
            Me.anbauimfremdbetriebFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' Decimal elements use the invariant XML number format. Example: 12.5 is written as 12.5
    ''' whatever the thread culture, never as 12,5.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("n-nachtraegliche-umstaende", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property nnachtraeglicheumstaende() As Decimal
        Get
            Return Me.nnachtraeglicheumstaendeField
        End Get
        Set
            Me.nnachtraeglicheumstaendeField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property nnachtraeglicheumstaendeSpecified() As Boolean
        Get
            Return Me.nnachtraeglicheumstaendeFieldSpecified
        End Get
        Set
            Me.nnachtraeglicheumstaendeFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' Only a naming link ties this text to nnachtraeglicheumstaende. It is written whenever it is
    ''' not Nothing, even if the numeric element is absent.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("n-nachtraegliche-umstaende-info", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property nnachtraeglicheumstaendeinfo() As String
        Get
            Return Me.nnachtraeglicheumstaendeinfoField
        End Get
        Set
            Me.nnachtraeglicheumstaendeinfoField = value
        End Set
    End Property
    
    ''' <summary>
    ''' nmin and nminSpecified travel together. Example: nmin = 0 with the flag True writes an n-min
    ''' element holding 0, while the same value with the flag False writes nothing, which a reader
    ''' then sees as absent rather than zero.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("n-min", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property nmin() As Decimal
        Get
            Return Me.nminField
        End Get
        Set
            Me.nminField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property nminSpecified() As Boolean
        Get
            Return Me.nminFieldSpecified
        End Get
        Set
            ' Deserializing a document that contains n-min sets this flag to True. Round-tripped
            ' objects therefore keep the element unless code clears the flag.
            Me.nminFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("n-min-vor-mehr-als-4-wochen", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property nminvormehrals4wochen() As Decimal
        Get
            Return Me.nminvormehrals4wochenField
        End Get
        Set
            Me.nminvormehrals4wochenField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property nminvormehrals4wochenSpecified() As Boolean
        Get
            Return Me.nminvormehrals4wochenFieldSpecified
        End Get
        Set
            Me.nminvormehrals4wochenFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' Written as the XML literals true or false when
    ''' nminprobein4wochennacheinarbeitungvorkulturSpecified is True.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("n-min-probe-in-4-wochen-nach-einarbeitung-vorkultur", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property nminprobein4wochennacheinarbeitungvorkultur() As Boolean
        Get
            Return Me.nminprobein4wochennacheinarbeitungvorkulturField
        End Get
        Set
            Me.nminprobein4wochennacheinarbeitungvorkulturField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property nminprobein4wochennacheinarbeitungvorkulturSpecified() As Boolean
        Get
            Return Me.nminprobein4wochennacheinarbeitungvorkulturFieldSpecified
        End Get
        Set
            Me.nminprobein4wochennacheinarbeitungvorkulturFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("n-ausnutzung-aus-herbstduengung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property nausnutzungausherbstduengung() As Decimal
        Get
            Return Me.nausnutzungausherbstduengungField
        End Get
        Set
            Me.nausnutzungausherbstduengungField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property nausnutzungausherbstduengungSpecified() As Boolean
        Get
            Return Me.nausnutzungausherbstduengungFieldSpecified
        End Get
        Set
            Me.nausnutzungausherbstduengungFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' Independent of nausnutzungausherbstduengung above. Each has its own flag, so either, both or
    ''' neither may appear.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("mistduengung-n-ausnutzung-aus-herbstduengung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property mistduengungnausnutzungausherbstduengung() As Decimal
        Get
            Return Me.mistduengungnausnutzungausherbstduengungField
        End Get
        Set
            Me.mistduengungnausnutzungausherbstduengungField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property mistduengungnausnutzungausherbstduengungSpecified() As Boolean
        Get
            Return Me.mistduengungnausnutzungausherbstduengungFieldSpecified
        End Get
        Set
            Me.mistduengungnausnutzungausherbstduengungFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' The element name keeps its hyphen while the property drops it. Lookups by element name must
    ''' use p2o5-abfuhr.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("p2o5-abfuhr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property p2o5abfuhr() As Decimal
        Get
            Return Me.p2o5abfuhrField
        End Get
        Set
            Me.p2o5abfuhrField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property p2o5abfuhrSpecified() As Boolean
        Get
            Return Me.p2o5abfuhrFieldSpecified
        End Get
        Set
            Me.p2o5abfuhrFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' No explicit name is given, so the element is literally anbauflaeche.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property anbauflaeche() As Decimal
        Get
            Return Me.anbauflaecheField
        End Get
        Set
            Me.anbauflaecheField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property anbauflaecheSpecified() As Boolean
        Get
            Return Me.anbauflaecheFieldSpecified
        End Get
        Set
            Me.anbauflaecheFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property bezugszeitraum() As String
        Get
            Return Me.bezugszeitraumField
        End Get
        Set
            Me.bezugszeitraumField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The property and its type share the name ernterueckstand. The element name comes from the
    ''' property, not from the type.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property ernterueckstand() As ernterueckstand
        Get
            Return Me.ernterueckstandField
        End Get
        Set
            Me.ernterueckstandField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property ernterueckstandSpecified() As Boolean
        Get
            Return Me.ernterueckstandFieldSpecified
        End Get
        Set
            Me.ernterueckstandFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property ertrag() As Decimal
        Get
            Return Me.ertragField
        End Get
        Set
            Me.ertragField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property ertragSpecified() As Boolean
        Get
            Return Me.ertragFieldSpecified
        End Get
        Set
            Me.ertragFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property fruchtart() As String
        Get
            Return Me.fruchtartField
        End Get
        Set
            Me.fruchtartField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("fruchtart-bezeichnung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property fruchtartbezeichnung() As String
        Get
            Return Me.fruchtartbezeichnungField
        End Get
        Set
            Me.fruchtartbezeichnungField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Written only when fruchtklasseSpecified is True; reading the element sets that flag.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property fruchtklasse() As fruchtklasse
        Get
            Return Me.fruchtklasseField
        End Get
        Set
            Me.fruchtklasseField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property fruchtklasseSpecified() As Boolean
        Get
            Return Me.fruchtklasseFieldSpecified
        End Get
        Set
            Me.fruchtklasseFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' Sequence position of this entry. The serializer neither checks uniqueness nor orders the
    ''' anbauten array by it.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property kulturfolge() As Integer
        Get
            Return Me.kulturfolgeField
        End Get
        Set
            Me.kulturfolgeField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property kulturfolgeSpecified() As Boolean
        Get
            Return Me.kulturfolgeFieldSpecified
        End Get
        Set
            Me.kulturfolgeFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' Stored as free text; nothing in this class parses it as a number.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property leguminosenanteil() As String
        Get
            Return Me.leguminosenanteilField
        End Get
        Set
            Me.leguminosenanteilField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("rp-gehalt-prozent", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property rpgehaltprozent() As Decimal
        Get
            Return Me.rpgehaltprozentField
        End Get
        Set
            Me.rpgehaltprozentField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property rpgehaltprozentSpecified() As Boolean
        Get
            Return Me.rpgehaltprozentFieldSpecified
        End Get
        Set
            Me.rpgehaltprozentFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property vorfruchtart() As String
        Get
            Return Me.vorfruchtartField
        End Get
        Set
            Me.vorfruchtartField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("gartenbau-vorfrucht", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property gartenbauvorfrucht() As String
        Get
            Return Me.gartenbauvorfruchtField
        End Get
        Set
            Me.gartenbauvorfruchtField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Written only with folieSpecified True. Otherwise the XML carries no folie element, and a
    ''' reader gets False with the flag False.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property folie() As Boolean
        Get
            Return Me.folieField
        End Get
        Set
            Me.folieField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property folieSpecified() As Boolean
        Get
            Return Me.folieFieldSpecified
        End Get
        Set
            Me.folieFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' DataType date writes only the calendar date. Example: a Date holding 14:30 on some day is
    ''' written as yyyy-MM-dd and the time is lost, so it reads back as midnight.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("beginn-anbausatz", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
    Public Property beginnanbausatz() As Date
        Get
            Return Me.beginnanbausatzField
        End Get
        Set
            Me.beginnanbausatzField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property beginnanbausatzSpecified() As Boolean
        Get
            Return Me.beginnanbausatzFieldSpecified
        End Get
        Set
            Me.beginnanbausatzFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' Same date-only handling as beginnanbausatz, with its own Specified flag.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("gueltigkeit-bei-satzweisem-anbau", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
    Public Property gueltigkeitbeisatzweisemanbau() As Date
        Get
            Return Me.gueltigkeitbeisatzweisemanbauField
        End Get
        Set
            Me.gueltigkeitbeisatzweisemanbauField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property gueltigkeitbeisatzweisemanbauSpecified() As Boolean
        Get
            Return Me.gueltigkeitbeisatzweisemanbauFieldSpecified
        End Get
        Set
            Me.gueltigkeitbeisatzweisemanbauFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("nmin-probenahmetiefe", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property nminprobenahmetiefe() As Decimal
        Get
            Return Me.nminprobenahmetiefeField
        End Get
        Set
            Me.nminprobenahmetiefeField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property nminprobenahmetiefeSpecified() As Boolean
        Get
            Return Me.nminprobenahmetiefeFieldSpecified
        End Get
        Set
            Me.nminprobenahmetiefeFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' The xs:integer value is held as a String. Example: a number larger than Int64 still fits,
    ''' because no numeric conversion happens here.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("vorkultur-lfd-nr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer")>  _
    Public Property vorkulturlfdnr() As String
        Get
            Return Me.vorkulturlfdnrField
        End Get
        Set
            Me.vorkulturlfdnrField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("lfd-nr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer")>  _
    Public Property lfdnr() As String
        Get
            Return Me.lfdnrField
        End Get
        Set
            Me.lfdnrField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Holds the fertiliser applications of this entry. The nested element is named duengungen and
    ''' contains the anbauDuengungen content.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property duengungen() As anbauDuengungen
        Get
            Return Me.duengungenField
        End Get
        Set
            Me.duengungenField = value
        End Set
    End Property
    
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
Partial Public Class anbauDuengungen
    
    ''' <summary>
    ''' The array field is written with XmlElement rather than XmlArray. Each entry becomes a
    ''' sibling duengung element directly inside duengungen, with no extra wrapper: three entries
    ''' give three consecutive duengung children.
    ''' </summary>
    Private duengungField() As duengung
    
    ''' <summary>
    ''' Sits beside the duengung list. Nothing in the class ties its value to whether that list is
    ''' empty or Nothing.
    ''' </summary>
    Private keineaktiveduengungField As Boolean
    
    Private keineaktiveduengungFieldSpecified As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute("duengung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property duengung() As duengung()
        Get
            ' Returns the stored array itself, not a copy. Changing its elements changes this
            ' object's state.
            Return Me.duengungField
        End Get
        Set
            ' Stores the caller's array reference. Later changes the caller makes to that array
            ' show up here.
            Me.duengungField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("keine-aktive-duengung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property keineaktiveduengung() As Boolean
        Get
            Return Me.keineaktiveduengungField
        End Get
        Set
            Me.keineaktiveduengungField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Controls whether keine-aktive-duengung appears at all. False omits the element even when
    ''' keineaktiveduengung is True.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property keineaktiveduengungSpecified() As Boolean
        Get
            Return Me.keineaktiveduengungFieldSpecified
        End Get
        Set
            Me.keineaktiveduengungFieldSpecified = value
        End Set
    End Property
    
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class duengung
    
    Private duengerbezeichnungField As String
    
    Private duengerbezeichnungbetriebField As String
    
    ''' <summary>
    ''' Has no Specified companion, so whether it is written depends only on its own value.
    ''' </summary>
    Private naehrstofftraegerartField As naehrstofftraegerart
    
    ''' <summary>
    ''' A Decimal with no Specified companion, so it is always written, as 0 when never assigned.
    ''' </summary>
    Private mengeineinheitnaehrstofftraegerprohaField As Decimal
    
    ''' <summary>
    ''' A Date with no Specified companion, so it is always written. A never-assigned value goes out
    ''' as 0001-01-01 because of the date-only DataType on the property.
    ''' </summary>
    Private aufbringdatumField As Date
    
    Private mistduengungField As Boolean
    
    ''' <summary>
    ''' Only this member of duengung can be left out as a value: mistduengung is written only while
    ''' the flag is True.
    ''' </summary>
    Private mistduengungFieldSpecified As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute("duenger-bezeichnung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property duengerbezeichnung() As String
        Get
            Return Me.duengerbezeichnungField
        End Get
        Set
            Me.duengerbezeichnungField = value
        End Set
    End Property
    
    ''' <summary>
    ''' A second, independent name string. Both bezeichnung elements are written whenever they are
    ''' not Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("duenger-bezeichnung-betrieb", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property duengerbezeichnungbetrieb() As String
        Get
            Return Me.duengerbezeichnungbetriebField
        End Get
        Set
            Me.duengerbezeichnungbetriebField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property naehrstofftraegerart() As naehrstofftraegerart
        Get
            Return Me.naehrstofftraegerartField
        End Get
        Set
            Me.naehrstofftraegerartField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("menge-in-einheit-naehrstofftraeger-pro-ha", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property mengeineinheitnaehrstofftraegerproha() As Decimal
        Get
            Return Me.mengeineinheitnaehrstofftraegerprohaField
        End Get
        Set
            Me.mengeineinheitnaehrstofftraegerprohaField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Element name aufbringdatum comes from the property. The time of day is dropped on write.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
    Public Property aufbringdatum() As Date
        Get
            Return Me.aufbringdatumField
        End Get
        Set
            Me.aufbringdatumField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property mistduengung() As Boolean
        Get
            Return Me.mistduengungField
        End Get
        Set
            Me.mistduengungField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property mistduengungSpecified() As Boolean
        Get
            Return Me.mistduengungFieldSpecified
        End Get
        Set
            Me.mistduengungFieldSpecified = value
        End Set
    End Property
    
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(TypeName:="anbau-keine-aufzeichnungspflicht")>  _
Partial Public Class anbaukeineaufzeichnungspflicht
    
    ''' <summary>
    ''' Stored as String against the xs:integer schema type, so no Int32 range check applies on
    ''' read.
    ''' </summary>
    Private kulturcodeField As String
    
    Private bezeichnungField As String
    
    Private duengungenkeineaufzeichnungspflichtField() As duengung
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer")>  _
    Public Property kulturcode() As String
        Get
            Return Me.kulturcodeField
        End Get
        Set
            Me.kulturcodeField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property bezeichnung() As String
        Get
            Return Me.bezeichnungField
        End Get
        Set
            Me.bezeichnungField = value
        End Set
    End Property
    
    ''' <summary>
    ''' This list, unlike anbauDuengungen.duengung, is wrapped: one
    ''' duengungen-keine-aufzeichnungspflicht element holds one duengung item per entry, the item
    ''' name coming from the element type. IsNullable False means Nothing entries are not written as
    ''' xsi:nil items.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute("duengungen-keine-aufzeichnungspflicht", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
     System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
    Public Property duengungenkeineaufzeichnungspflicht() As duengung()
        Get
            ' Returns the live array; callers must check for Nothing, which the serializer leaves
            ' when the wrapper element is missing.
            Return Me.duengungenkeineaufzeichnungspflichtField
        End Get
        Set
            Me.duengungenkeineaufzeichnungspflichtField = value
        End Set
    End Property
    
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class schlag
    
    ''' <summary>
    ''' Plot number as text for xs:integer. Leading zeros or very large values are not lost to a
    ''' numeric conversion.
    ''' </summary>
    Private schlagnummerField As String
    
    Private schlagnameField As String
    
    ''' <summary>
    ''' A single object, not an array. At most one such block is read or written per schlag.
    ''' </summary>
    Private anbaukeineaufzeichnungspflichtField As anbaukeineaufzeichnungspflicht
    
    Private bodenklimaraumField As bodenklimaraum
    
    Private bodenklimaraumFieldSpecified As Boolean
    
    ''' <summary>
    ''' Integer with a flag: eu-code is written only while eucodeSpecified is True.
    ''' </summary>
    Private eucodeField As Integer
    
    Private eucodeFieldSpecified As Boolean
    
    ''' <summary>
    ''' No Specified companion, so flaeche is always written, as 0 if never set.
    ''' </summary>
    Private flaecheField As Decimal
    
    Private flikField As String
    
    ''' <summary>
    ''' Written only with nrestriktionkgprohaSpecified True. A restriction value of 0 with the flag
    ''' True is still written and differs from absent.
    ''' </summary>
    Private nrestriktionkgprohaField As Decimal
    
    Private nrestriktionkgprohaFieldSpecified As Boolean
    
    Private nkulisseField As Boolean
    
    Private nkulisseFieldSpecified As Boolean
    
    Private pkulisseField As Boolean
    
    Private pkulisseFieldSpecified As Boolean
    
    ''' <summary>
    ''' The three compost years are separate Decimals, each with its own flag, so any subset of the
    ''' years can be present in the XML.
    ''' </summary>
    Private nkompostvordreijahrenField As Decimal
    
    Private nkompostvordreijahrenFieldSpecified As Boolean
    
    Private nkompostvoreinemjahrField As Decimal
    
    Private nkompostvoreinemjahrFieldSpecified As Boolean
    
    Private nkompostvorzweijahrenField As Decimal
    
    Private nkompostvorzweijahrenFieldSpecified As Boolean
    
    ''' <summary>
    ''' Like the compost values, this is absent from the XML unless norgduengungvorjahrSpecified is
    ''' True.
    ''' </summary>
    Private norgduengungvorjahrField As Decimal
    
    Private norgduengungvorjahrFieldSpecified As Boolean
    
    ''' <summary>
    ''' Has no Specified companion, so its presence depends only on its own value.
    ''' </summary>
    Private nutzungsartField As nutzungsart
    
    ''' <summary>
    ''' Together with the two arrays below, this is serialized as a wrapper element holding one item
    ''' per entry. Nothing omits the wrapper, while an empty array writes an empty one.
    ''' </summary>
    Private anbautenField() As anbau
    
    Private bodenuntersuchungenField() As bodenuntersuchung
    
    Private beweidungenField() As beweidung
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer")>  _
    Public Property schlagnummer() As String
        Get
            Return Me.schlagnummerField
        End Get
        Set
            Me.schlagnummerField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property schlagname() As String
        Get
            Return Me.schlagnameField
        End Get
        Set
            Me.schlagnameField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("anbau-keine-aufzeichnungspflicht", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property anbaukeineaufzeichnungspflicht() As anbaukeineaufzeichnungspflicht
        Get
            Return Me.anbaukeineaufzeichnungspflichtField
        End Get
        Set
            Me.anbaukeineaufzeichnungspflichtField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property bodenklimaraum() As bodenklimaraum
        Get
            Return Me.bodenklimaraumField
        End Get
        Set
            Me.bodenklimaraumField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property bodenklimaraumSpecified() As Boolean
        Get
            Return Me.bodenklimaraumFieldSpecified
        End Get
        Set
            Me.bodenklimaraumFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("eu-code", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property eucode() As Integer
        Get
            Return Me.eucodeField
        End Get
        Set
            Me.eucodeField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property eucodeSpecified() As Boolean
        Get
            Return Me.eucodeFieldSpecified
        End Get
        Set
            Me.eucodeFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property flaeche() As Decimal
        Get
            Return Me.flaecheField
        End Get
        Set
            Me.flaecheField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property flik() As String
        Get
            Return Me.flikField
        End Get
        Set
            Me.flikField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("n-restriktion-kg-pro-ha", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property nrestriktionkgproha() As Decimal
        Get
            Return Me.nrestriktionkgprohaField
        End Get
        Set
            Me.nrestriktionkgprohaField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property nrestriktionkgprohaSpecified() As Boolean
        Get
            Return Me.nrestriktionkgprohaFieldSpecified
        End Get
        Set
            Me.nrestriktionkgprohaFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("n-kulisse", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property nkulisse() As Boolean
        Get
            Return Me.nkulisseField
        End Get
        Set
            Me.nkulisseField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property nkulisseSpecified() As Boolean
        Get
            Return Me.nkulisseFieldSpecified
        End Get
        Set
            Me.nkulisseFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("p-kulisse", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property pkulisse() As Boolean
        Get
            Return Me.pkulisseField
        End Get
        Set
            Me.pkulisseField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property pkulisseSpecified() As Boolean
        Get
            Return Me.pkulisseFieldSpecified
        End Get
        Set
            Me.pkulisseFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("n-kompost-vor-drei-jahren", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property nkompostvordreijahren() As Decimal
        Get
            Return Me.nkompostvordreijahrenField
        End Get
        Set
            Me.nkompostvordreijahrenField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property nkompostvordreijahrenSpecified() As Boolean
        Get
            Return Me.nkompostvordreijahrenFieldSpecified
        End Get
        Set
            Me.nkompostvordreijahrenFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("n-kompost-vor-einem-jahr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property nkompostvoreinemjahr() As Decimal
        Get
            Return Me.nkompostvoreinemjahrField
        End Get
        Set
            Me.nkompostvoreinemjahrField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property nkompostvoreinemjahrSpecified() As Boolean
        Get
            Return Me.nkompostvoreinemjahrFieldSpecified
        End Get
        Set
            Me.nkompostvoreinemjahrFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("n-kompost-vor-zwei-jahren", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property nkompostvorzweijahren() As Decimal
        Get
            Return Me.nkompostvorzweijahrenField
        End Get
        Set
            Me.nkompostvorzweijahrenField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property nkompostvorzweijahrenSpecified() As Boolean
        Get
            Return Me.nkompostvorzweijahrenFieldSpecified
        End Get
        Set
            Me.nkompostvorzweijahrenFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("n-org-duengung-vorjahr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property norgduengungvorjahr() As Decimal
        Get
            Return Me.norgduengungvorjahrField
        End Get
        Set
            Me.norgduengungvorjahrField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property norgduengungvorjahrSpecified() As Boolean
        Get
            Return Me.norgduengungvorjahrFieldSpecified
        End Get
        Set
            Me.norgduengungvorjahrFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property nutzungsart() As nutzungsart
        Get
            Return Me.nutzungsartField
        End Get
        Set
            Me.nutzungsartField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The wrapper element is anbauten and each item is an anbau element. Because IsNullable is
    ''' False, Nothing entries are not written as xsi:nil items.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
     System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
    Public Property anbauten() As anbau()
        Get
            ' Returns the live array, or Nothing when the XML had no anbauten element; iterating
            ' code must allow for both.
            Return Me.anbautenField
        End Get
        Set
            Me.anbautenField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Same wrapped-array mapping as anbauten, with items named bodenuntersuchung.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
     System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
    Public Property bodenuntersuchungen() As bodenuntersuchung()
        Get
            Return Me.bodenuntersuchungenField
        End Get
        Set
            Me.bodenuntersuchungenField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Same wrapped-array mapping, with items named beweidung.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
     System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
    Public Property beweidungen() As beweidung()
        Get
            Return Me.beweidungenField
        End Get
        Set
            ' Replaces the whole array reference; entries are not merged with the previous array.
            Me.beweidungenField = value
        End Set
    End Property
    
End Class
End Namespace
