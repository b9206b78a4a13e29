' Holds one plot record and its nested data as plain classes that XmlSerializer reads and writes:
' schlag owns a single anbau-keine-aufzeichnungspflicht object and three wrapped lists (anbauten,
' bodenuntersuchungen, beweidungen). Each anbau holds crop figures and one anbauDuengungen
' container, whose duengung entries use the same class as the list inside
' anbaukeineaufzeichnungspflicht. The accessors only pass values to and from private fields, with
' no checks, so the data rules live in the schema and the calling code. Optional value-typed
' elements are paired with an XmlIgnore'd Specified Boolean that decides whether the element is
' written and reports whether it was read.
Imports System.Xml.Serialization
Namespace Duengebedarf.EnniDBE2023

    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class schlag
        
        ''' <summary>
        ''' Backs schlagnummer, which the attribute marks as xs:integer but which is held as a
        ''' String, so the serializer writes the text as given; nothing in this class checks that it
        ''' contains digits. When left as Nothing, the element is left out of the output.
        ''' </summary>
        Private schlagnummerField As String
        
        ''' <summary>
        ''' Plain text element. Nothing omits the element, while an empty string still writes an
        ''' empty schlagname element, so the two cases differ in the output.
        ''' </summary>
        Private schlagnameField As String
        
        ''' <summary>
        ''' A single nested object, not a list, written as the element
        ''' anbau-keine-aufzeichnungspflicht. When it is Nothing, that element is omitted.
        ''' </summary>
        Private anbaukeineaufzeichnungspflichtField As anbaukeineaufzeichnungspflicht
        
        ''' <summary>
        ''' Optional element whose output is governed by bodenklimaraumFieldSpecified; assigning a
        ''' value here on its own does not make it appear in the XML.
        ''' </summary>
        Private bodenklimaraumField As bodenklimaraum
        
        ''' <summary>
        ''' Presence flag for bodenklimaraum. XmlSerializer writes the element only while this is
        ''' True and sets it to True when the element is found on read. Because the property is
        ''' XmlIgnore'd, the flag itself never appears in the XML, but SerializableAttribute still
        ''' carries it along in runtime field-based serialization.
        ''' </summary>
        Private bodenklimaraumFieldSpecified As Boolean
        
        ''' <summary>
        ''' Integer written as the element eu-code. Its default is 0, and with eucodeFieldSpecified
        ''' False nothing is written, so an unset code and a set code of 0 only differ through the
        ''' flag.
        ''' </summary>
        Private eucodeField As Integer
        
        ''' <summary>
        ''' Worked case: eucode = 5 with this flag False writes no eu-code element; after setting it
        ''' to True the output contains eu-code with the text 5. On read, a document without eu-code
        ''' leaves the code at 0 and this flag False.
        ''' </summary>
        Private eucodeFieldSpecified As Boolean
        
        ''' <summary>
        ''' Has no Specified companion, so the flaeche element is written on every serialization; an
        ''' untouched object writes 0 rather than leaving the element out.
        ''' </summary>
        Private flaecheField As Decimal
        
        ''' <summary>
        ''' Text element. A Nothing value omits flik from the output instead of writing an empty
        ''' element.
        ''' </summary>
        Private flikField As String
        
        ''' <summary>
        ''' Written under the hyphenated name n-restriktion-kg-pro-ha; renaming the property does
        ''' not change the XML name, because the attribute fixes it.
        ''' </summary>
        Private nrestriktionkgprohaField As Decimal
        
        ''' <summary>
        ''' Must be True for the restriction value to be written; a value of 0 with this flag True
        ''' is written as 0, not skipped.
        ''' </summary>
        Private nrestriktionkgprohaFieldSpecified As Boolean
        
        ''' <summary>
        ''' Boolean written as n-kulisse. With its flag the field has three states in XML: absent,
        ''' false and true.
        ''' </summary>
        Private nkulisseField As Boolean
        
        ''' <summary>
        ''' Example: nkulisse False with this flag False writes nothing; with the flag True it
        ''' writes n-kulisse with the text false. On read, 1 and 0 are accepted as well as true and
        ''' false.
        ''' </summary>
        Private nkulisseFieldSpecified As Boolean
        
        ''' <summary>
        ''' Separate element n-kulisse-alt with its own flag; setting nkulisse does not touch this
        ''' field or its flag.
        ''' </summary>
        Private nkulissealtField As Boolean
        
        Private nkulissealtFieldSpecified As Boolean
        
        ''' <summary>
        ''' Written as p-kulisse; follows the same absent, false or true scheme as the n-kulisse
        ''' pair.
        ''' </summary>
        Private pkulisseField As Boolean
        
        Private pkulisseFieldSpecified As Boolean
        
        ''' <summary>
        ''' Written as p-kulisse-alt, independent of pkulisse and of both n-kulisse fields.
        ''' </summary>
        Private pkulissealtField As Boolean
        
        Private pkulissealtFieldSpecified As Boolean
        
        ''' <summary>
        ''' One of three compost amounts for different years, each with its own presence flag, so
        ''' any subset of the three can be written.
        ''' </summary>
        Private nkompostvordreijahrenField As Decimal
        
        ''' <summary>
        ''' Controls only n-kompost-vor-drei-jahren; the one-year and two-year values have separate
        ''' flags.
        ''' </summary>
        Private nkompostvordreijahrenFieldSpecified As Boolean
        
        ''' <summary>
        ''' Written as n-kompost-vor-einem-jahr when its flag is True. Decimals are written with
        ''' invariant formatting, so the decimal separator is a point regardless of the machine
        ''' culture.
        ''' </summary>
        Private nkompostvoreinemjahrField As Decimal
        
        Private nkompostvoreinemjahrFieldSpecified As Boolean
        
        ''' <summary>
        ''' Written as n-kompost-vor-zwei-jahren. Declared after the one-year value, and since the
        ''' serializer emits elements in member order, moving the property moves the element in the
        ''' output.
        ''' </summary>
        Private nkompostvorzweijahrenField As Decimal
        
        Private nkompostvorzweijahrenFieldSpecified As Boolean
        
        ''' <summary>
        ''' Written as n-org-duengung-vorjahr, only while norgduengungvorjahrFieldSpecified is True.
        ''' </summary>
        Private norgduengungvorjahrField As Decimal
        
        Private norgduengungvorjahrFieldSpecified As Boolean
        
        ''' <summary>
        ''' Unlike bodenklimaraum, this element has no companion flag, so its presence in the output
        ''' cannot be switched by a Specified property.
        ''' </summary>
        Private nutzungsartField As nutzungsart
        
        ''' <summary>
        ''' XmlArray wraps the list in an anbauten element holding one anbau element per entry.
        ''' Nothing omits the wrapper entirely, while an empty array writes an empty anbauten
        ''' element.
        ''' </summary>
        Private anbautenField() As anbau
        
        ''' <summary>
        ''' Wrapped the same way as anbauten, in a bodenuntersuchungen element; IsNullable False on
        ''' the items means no nil marker is written for Nothing entries.
        ''' </summary>
        Private bodenuntersuchungenField() As bodenuntersuchung
        
        ''' <summary>
        ''' Third wrapped list, emitted after anbauten and bodenuntersuchungen, following
        ''' declaration order.
        ''' </summary>
        Private beweidungenField() As beweidung
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer")> _
        Public Property schlagnummer() As String
            Get
                ' The accessors in these classes only read or store the backing field, so any
                ' value is accepted here and checks must happen in the caller or against the
                ' schema.
                Return Me.schlagnummerField
            End Get
            Set
                ' Stores the string as given; no trimming or number parsing takes place.
                Me.schlagnummerField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property schlagname() As String
            Get
                Return Me.schlagnameField
            End Get
            Set
                Me.schlagnameField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("anbau-keine-aufzeichnungspflicht", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property anbaukeineaufzeichnungspflicht() As anbaukeineaufzeichnungspflicht
            Get
                ' Returns the stored object itself, so changes made through the result are changes
                ' to this schlag.
                Return Me.anbaukeineaufzeichnungspflichtField
            End Get
            Set
                Me.anbaukeineaufzeichnungspflichtField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property bodenklimaraum() As bodenklimaraum
            Get
                Return Me.bodenklimaraumField
            End Get
            Set
                ' Assigning the value does not set bodenklimaraumSpecified; callers that want the
                ' element written must set both.
                Me.bodenklimaraumField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property bodenklimaraumSpecified() As Boolean
            Get
                Return Me.bodenklimaraumFieldSpecified
            End Get
            Set
                ' Clearing this to False drops the element from the next serialization while the
                ' stored bodenklimaraum value stays as it was.
                Me.bodenklimaraumFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("eu-code", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property eucode() As Integer
            Get
                Return Me.eucodeField
            End Get
            Set
                ' Setting 0 here and then eucodeSpecified = True writes eu-code with the text 0,
                ' which differs from leaving the flag False.
                Me.eucodeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property eucodeSpecified() As Boolean
            Get
                Return Me.eucodeFieldSpecified
            End Get
            Set
                Me.eucodeFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property flaeche() As Decimal
            Get
                Return Me.flaecheField
            End Get
            Set
                ' Any Decimal is stored, including negatives; because there is no flag, it is
                ' written on every serialization.
                Me.flaecheField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property flik() As String
            Get
                Return Me.flikField
            End Get
            Set
                Me.flikField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("n-restriktion-kg-pro-ha", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property nrestriktionkgproha() As Decimal
            Get
                Return Me.nrestriktionkgprohaField
            End Get
            Set
                Me.nrestriktionkgprohaField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property nrestriktionkgprohaSpecified() As Boolean
            Get
                Return Me.nrestriktionkgprohaFieldSpecified
            End Get
            Set
                Me.nrestriktionkgprohaFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("n-kulisse", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property nkulisse() As Boolean
            Get
                Return Me.nkulisseField
            End Get
            Set
                Me.nkulisseField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property nkulisseSpecified() As Boolean
            Get
                Return Me.nkulisseFieldSpecified
            End Get
            Set
                Me.nkulisseFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("n-kulisse-alt", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property nkulissealt() As Boolean
            Get
                Return Me.nkulissealtField
            End Get
            Set
                Me.nkulissealtField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property nkulissealtSpecified() As Boolean
            Get
                Return Me.nkulissealtFieldSpecified
            End Get
            Set
                Me.nkulissealtFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("p-kulisse", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property pkulisse() As Boolean
            Get
                Return Me.pkulisseField
            End Get
            Set
                Me.pkulisseField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property pkulisseSpecified() As Boolean
            Get
                Return Me.pkulisseFieldSpecified
            End Get
            Set
                Me.pkulisseFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("p-kulisse-alt", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property pkulissealt() As Boolean
            Get
                Return Me.pkulissealtField
            End Get
            Set
                Me.pkulissealtField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property pkulissealtSpecified() As Boolean
            Get
                Return Me.pkulissealtFieldSpecified
            End Get
            Set
                Me.pkulissealtFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("n-kompost-vor-drei-jahren", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property nkompostvordreijahren() As Decimal
            Get
                Return Me.nkompostvordreijahrenField
            End Get
            Set
                Me.nkompostvordreijahrenField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property nkompostvordreijahrenSpecified() As Boolean
            Get
                Return Me.nkompostvordreijahrenFieldSpecified
            End Get
            Set
                Me.nkompostvordreijahrenFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("n-kompost-vor-einem-jahr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property nkompostvoreinemjahr() As Decimal
            Get
                Return Me.nkompostvoreinemjahrField
            End Get
            Set
                Me.nkompostvoreinemjahrField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property nkompostvoreinemjahrSpecified() As Boolean
            Get
                Return Me.nkompostvoreinemjahrFieldSpecified
            End Get
            Set
                Me.nkompostvoreinemjahrFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("n-kompost-vor-zwei-jahren", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property nkompostvorzweijahren() As Decimal
            Get
                Return Me.nkompostvorzweijahrenField
            End Get
            Set
                Me.nkompostvorzweijahrenField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property nkompostvorzweijahrenSpecified() As Boolean
            Get
                Return Me.nkompostvorzweijahrenFieldSpecified
            End Get
            Set
                Me.nkompostvorzweijahrenFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("n-org-duengung-vorjahr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property norgduengungvorjahr() As Decimal
            Get
                Return Me.norgduengungvorjahrField
            End Get
            Set
                Me.norgduengungvorjahrField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property norgduengungvorjahrSpecified() As Boolean
            Get
                Return Me.norgduengungvorjahrFieldSpecified
            End Get
            Set
                Me.norgduengungvorjahrFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property nutzungsart() As nutzungsart
            Get
                Return Me.nutzungsartField
            End Get
            Set
                Me.nutzungsartField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> _
        Public Property anbauten() As anbau()
            Get
                Return Me.anbautenField
            End Get
            Set
                ' Stores the caller's array reference, not a copy, so later edits to that array
                ' show up here and in the next serialization.
                Me.anbautenField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> _
        Public Property bodenuntersuchungen() As bodenuntersuchung()
            Get
                Return Me.bodenuntersuchungenField
            End Get
            Set
                ' Same reference semantics as anbauten: the array passed in is kept as is.
                Me.bodenuntersuchungenField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> _
        Public Property beweidungen() As beweidung()
            Get
                Return Me.beweidungenField
            End Get
            Set
                ' Assigning Nothing removes the beweidungen wrapper from the output; assigning an
                ' empty array keeps an empty wrapper.
                Me.beweidungenField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="anbau-keine-aufzeichnungspflicht")> _
    Public Class anbaukeineaufzeichnungspflicht
        
        ''' <summary>
        ''' Held as a String although marked xs:integer, so the text is written as is; Nothing omits
        ''' kulturcode.
        ''' </summary>
        Private kulturcodeField As String
        
        ''' <summary>
        ''' Free text element; Nothing omits it.
        ''' </summary>
        Private bezeichnungField As String
        
        ''' <summary>
        ''' Wrapped list named duengungen-keine-aufzeichnungspflicht; its items have no explicit
        ''' element name, so each entry is written as a duengung element after the type name.
        ''' </summary>
        Private duengungenkeineaufzeichnungspflichtField() As duengung
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer")> _
        Public Property kulturcode() As String
            Get
                Return Me.kulturcodeField
            End Get
            Set
                Me.kulturcodeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property bezeichnung() As String
            Get
                Return Me.bezeichnungField
            End Get
            Set
                Me.bezeichnungField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayAttribute("duengungen-keine-aufzeichnungspflicht", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> _
        Public Property duengungenkeineaufzeichnungspflicht() As duengung()
            Get
                Return Me.duengungenkeineaufzeichnungspflichtField
            End Get
            Set
                ' The array reference is stored directly; duengung objects in it may be shared
                ' with other lists, since nothing here copies them.
                Me.duengungenkeineaufzeichnungspflichtField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class anbau
        
        ''' <summary>
        ''' Optional element governed by aussaatterminFieldSpecified; without the flag the value is
        ''' never written.
        ''' </summary>
        Private aussaatterminField As aussaattermin
        
        Private aussaatterminFieldSpecified As Boolean
        
        ''' <summary>
        ''' Written as anbau-im-fremdbetrieb; the flag below separates not stated from explicitly
        ''' false.
        ''' </summary>
        Private anbauimfremdbetriebField As Boolean
        
        Private anbauimfremdbetriebFieldSpecified As Boolean
        
        ''' <summary>
        ''' Amount written as n-nachtraegliche-umstaende; its companion text in
        ''' nnachtraeglicheumstaendeinfoField is independent and has no flag.
        ''' </summary>
        Private nnachtraeglicheumstaendeField As Decimal
        
        Private nnachtraeglicheumstaendeFieldSpecified As Boolean
        
        ''' <summary>
        ''' String without a flag: written whenever it is not Nothing, even if the related amount is
        ''' not specified.
        ''' </summary>
        Private nnachtraeglicheumstaendeinfoField As String
        
        ''' <summary>
        ''' Written as n-min only while nminFieldSpecified is True; a read document without it
        ''' leaves 0 here and the flag False.
        ''' </summary>
        Private nminField As Decimal
        
        Private nminFieldSpecified As Boolean
        
        ''' <summary>
        ''' Separate value written as n-min-vor-mehr-als-4-wochen with its own flag; the class does
        ''' not relate it to nmin.
        ''' </summary>
        Private nminvormehrals4wochenField As Decimal
        
        Private nminvormehrals4wochenFieldSpecified As Boolean
        
        ''' <summary>
        ''' Boolean written as n-min-probe-in-4-wochen-nach-einarbeitung-vorkultur; absent, false
        ''' and true are distinguishable through the flag.
        ''' </summary>
        Private nminprobein4wochennacheinarbeitungvorkulturField As Boolean
        
        Private nminprobein4wochennacheinarbeitungvorkulturFieldSpecified As Boolean
        
        ''' <summary>
        ''' Written as n-ausnutzung-aus-herbstduengung; it and the manure variant below have
        ''' separate flags and may be set together.
        ''' </summary>
        Private nausnutzungausherbstduengungField As Decimal
        
        Private nausnutzungausherbstduengungFieldSpecified As Boolean
        
        ''' <summary>
        ''' Written as mistduengung-n-ausnutzung-aus-herbstduengung, controlled by its own Specified
        ''' flag only.
        ''' </summary>
        Private mistduengungnausnutzungausherbstduengungField As Decimal
        
        Private mistduengungnausnutzungausherbstduengungFieldSpecified As Boolean
        
        ''' <summary>
        ''' Written as p2o5-abfuhr while its flag is True.
        ''' </summary>
        Private p2o5abfuhrField As Decimal
        
        Private p2o5abfuhrFieldSpecified As Boolean
        
        ''' <summary>
        ''' Unlike schlag.flaeche, this area has a presence flag, so an anbau can leave it out of
        ''' the XML.
        ''' </summary>
        Private anbauflaecheField As Decimal
        
        Private anbauflaecheFieldSpecified As Boolean
        
        ''' <summary>
        ''' Text element with no flag; Nothing omits it.
        ''' </summary>
        Private bezugszeitraumField As String
        
        ''' <summary>
        ''' Optional element governed by ernterueckstandFieldSpecified.
        ''' </summary>
        Private ernterueckstandField As ernterueckstand
        
        Private ernterueckstandFieldSpecified As Boolean
        
        ''' <summary>
        ''' Decimal written as ertrag only while ertragFieldSpecified is True; a yield of 0 still
        ''' needs the flag set to appear.
        ''' </summary>
        Private ertragField As Decimal
        
        Private ertragFieldSpecified As Boolean
        
        ''' <summary>
        ''' Text element; the descriptive name in fruchtartbezeichnungField is stored separately,
        ''' and the class keeps no link between them.
        ''' </summary>
        Private fruchtartField As String
        
        ''' <summary>
        ''' Written as fruchtart-bezeichnung; Nothing omits it.
        ''' </summary>
        Private fruchtartbezeichnungField As String
        
        ''' <summary>
        ''' Optional element governed by fruchtklasseFieldSpecified.
        ''' </summary>
        Private fruchtklasseField As fruchtklasse
        
        Private fruchtklasseFieldSpecified As Boolean
        
        ''' <summary>
        ''' Integer written as kulturfolge; the default of 0 is only written when
        ''' kulturfolgeFieldSpecified is True.
        ''' </summary>
        Private kulturfolgeField As Integer
        
        Private kulturfolgeFieldSpecified As Boolean
        
        ''' <summary>
        ''' Plain String without a DataType, so any text is written and read unchanged.
        ''' </summary>
        Private leguminosenanteilField As String
        
        ''' <summary>
        ''' Written as rp-gehalt-prozent while its flag is True; the class does not limit the range.
        ''' </summary>
        Private rpgehaltprozentField As Decimal
        
        Private rpgehaltprozentFieldSpecified As Boolean
        
        ''' <summary>
        ''' Text element; Nothing omits it, as with gartenbauvorfruchtField below.
        ''' </summary>
        Private vorfruchtartField As String
        
        Private gartenbauvorfruchtField As String
        
        ''' <summary>
        ''' Boolean with a presence flag; false is written only when folieFieldSpecified is True.
        ''' </summary>
        Private folieField As Boolean
        
        Private folieFieldSpecified As Boolean
        
        ''' <summary>
        ''' DataType date writes only the calendar date, so any time of day is lost on write and
        ''' comes back as midnight on read; the element is beginn-anbausatz.
        ''' </summary>
        Private beginnanbausatzField As Date
        
        ''' <summary>
        ''' Needed because a Date cannot be Nothing; without this flag the default Date would
        ''' otherwise be indistinguishable from a real value.
        ''' </summary>
        Private beginnanbausatzFieldSpecified As Boolean
        
        ''' <summary>
        ''' Second date-only value, written as gueltigkeit-bei-satzweisem-anbau and controlled by
        ''' its own flag.
        ''' </summary>
        Private gueltigkeitbeisatzweisemanbauField As Date
        
        Private gueltigkeitbeisatzweisemanbauFieldSpecified As Boolean
        
        ''' <summary>
        ''' Written as nmin-probenahmetiefe, without the hyphen between n and min that the other
        ''' nmin elements use; the attribute fixes that spelling.
        ''' </summary>
        Private nminprobenahmetiefeField As Decimal
        
        Private nminprobenahmetiefeFieldSpecified As Boolean
        
        ''' <summary>
        ''' Held as a String marked xs:integer and written as vorkultur-lfd-nr; nothing here checks
        ''' it against any other anbau.
        ''' </summary>
        Private vorkulturlfdnrField As String
        
        ''' <summary>
        ''' Written as lfd-nr; as a String, it keeps the text exactly as assigned.
        ''' </summary>
        Private lfdnrField As String
        
        ''' <summary>
        ''' Single container object for this crop's fertilisation data; Nothing omits the duengungen
        ''' element.
        ''' </summary>
        Private duengungenField As anbauDuengungen
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property aussaattermin() As aussaattermin
            Get
                Return Me.aussaatterminField
            End Get
            Set
                Me.aussaatterminField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property aussaatterminSpecified() As Boolean
            Get
                Return Me.aussaatterminFieldSpecified
            End Get
            Set
                Me.aussaatterminFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("anbau-im-fremdbetrieb", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property anbauimfremdbetrieb() As Boolean
            Get
                Return Me.anbauimfremdbetriebField
            End Get
            Set
                Me.anbauimfremdbetriebField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property anbauimfremdbetriebSpecified() As Boolean
            Get
                Return Me.anbauimfremdbetriebFieldSpecified
            End Get
            Set
                Me.anbauimfremdbetriebFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("n-nachtraegliche-umstaende", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property nnachtraeglicheumstaende() As Decimal
            Get
                Return Me.nnachtraeglicheumstaendeField
            End Get
            Set
                Me.nnachtraeglicheumstaendeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property nnachtraeglicheumstaendeSpecified() As Boolean
            Get
                Return Me.nnachtraeglicheumstaendeFieldSpecified
            End Get
            Set
                Me.nnachtraeglicheumstaendeFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("n-nachtraegliche-umstaende-info", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property nnachtraeglicheumstaendeinfo() As String
            Get
                Return Me.nnachtraeglicheumstaendeinfoField
            End Get
            Set
                Me.nnachtraeglicheumstaendeinfoField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("n-min", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property nmin() As Decimal
            Get
                Return Me.nminField
            End Get
            Set
                Me.nminField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property nminSpecified() As Boolean
            Get
                Return Me.nminFieldSpecified
            End Get
            Set
                Me.nminFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("n-min-vor-mehr-als-4-wochen", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property nminvormehrals4wochen() As Decimal
            Get
                Return Me.nminvormehrals4wochenField
            End Get
            Set
                Me.nminvormehrals4wochenField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property nminvormehrals4wochenSpecified() As Boolean
            Get
                Return Me.nminvormehrals4wochenFieldSpecified
            End Get
            Set
                Me.nminvormehrals4wochenFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("n-min-probe-in-4-wochen-nach-einarbeitung-vorkultur", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property nminprobein4wochennacheinarbeitungvorkultur() As Boolean
            Get
                Return Me.nminprobein4wochennacheinarbeitungvorkulturField
            End Get
            Set
                Me.nminprobein4wochennacheinarbeitungvorkulturField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property nminprobein4wochennacheinarbeitungvorkulturSpecified() As Boolean
            Get
                Return Me.nminprobein4wochennacheinarbeitungvorkulturFieldSpecified
            End Get
            Set
                Me.nminprobein4wochennacheinarbeitungvorkulturFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("n-ausnutzung-aus-herbstduengung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property nausnutzungausherbstduengung() As Decimal
            Get
                Return Me.nausnutzungausherbstduengungField
            End Get
            Set
                Me.nausnutzungausherbstduengungField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property nausnutzungausherbstduengungSpecified() As Boolean
            Get
                Return Me.nausnutzungausherbstduengungFieldSpecified
            End Get
            Set
                Me.nausnutzungausherbstduengungFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("mistduengung-n-ausnutzung-aus-herbstduengung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property mistduengungnausnutzungausherbstduengung() As Decimal
            Get
                Return Me.mistduengungnausnutzungausherbstduengungField
            End Get
            Set
                Me.mistduengungnausnutzungausherbstduengungField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property mistduengungnausnutzungausherbstduengungSpecified() As Boolean
            Get
                Return Me.mistduengungnausnutzungausherbstduengungFieldSpecified
            End Get
            Set
                Me.mistduengungnausnutzungausherbstduengungFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("p2o5-abfuhr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property p2o5abfuhr() As Decimal
            Get
                Return Me.p2o5abfuhrField
            End Get
            Set
                Me.p2o5abfuhrField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property p2o5abfuhrSpecified() As Boolean
            Get
                Return Me.p2o5abfuhrFieldSpecified
            End Get
            Set
                Me.p2o5abfuhrFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property anbauflaeche() As Decimal
            Get
                Return Me.anbauflaecheField
            End Get
            Set
                Me.anbauflaecheField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property anbauflaecheSpecified() As Boolean
            Get
                Return Me.anbauflaecheFieldSpecified
            End Get
            Set
                Me.anbauflaecheFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property bezugszeitraum() As String
            Get
                Return Me.bezugszeitraumField
            End Get
            Set
                Me.bezugszeitraumField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property ernterueckstand() As ernterueckstand
            Get
                Return Me.ernterueckstandField
            End Get
            Set
                Me.ernterueckstandField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property ernterueckstandSpecified() As Boolean
            Get
                Return Me.ernterueckstandFieldSpecified
            End Get
            Set
                Me.ernterueckstandFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property ertrag() As Decimal
            Get
                Return Me.ertragField
            End Get
            Set
                Me.ertragField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property ertragSpecified() As Boolean
            Get
                Return Me.ertragFieldSpecified
            End Get
            Set
                Me.ertragFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property fruchtart() As String
            Get
                Return Me.fruchtartField
            End Get
            Set
                Me.fruchtartField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("fruchtart-bezeichnung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property fruchtartbezeichnung() As String
            Get
                Return Me.fruchtartbezeichnungField
            End Get
            Set
                Me.fruchtartbezeichnungField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property fruchtklasse() As fruchtklasse
            Get
                Return Me.fruchtklasseField
            End Get
            Set
                Me.fruchtklasseField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property fruchtklasseSpecified() As Boolean
            Get
                Return Me.fruchtklasseFieldSpecified
            End Get
            Set
                Me.fruchtklasseFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property kulturfolge() As Integer
            Get
                Return Me.kulturfolgeField
            End Get
            Set
                Me.kulturfolgeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property kulturfolgeSpecified() As Boolean
            Get
                Return Me.kulturfolgeFieldSpecified
            End Get
            Set
                Me.kulturfolgeFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property leguminosenanteil() As String
            Get
                Return Me.leguminosenanteilField
            End Get
            Set
                Me.leguminosenanteilField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("rp-gehalt-prozent", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property rpgehaltprozent() As Decimal
            Get
                Return Me.rpgehaltprozentField
            End Get
            Set
                Me.rpgehaltprozentField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property rpgehaltprozentSpecified() As Boolean
            Get
                Return Me.rpgehaltprozentFieldSpecified
            End Get
            Set
                Me.rpgehaltprozentFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property vorfruchtart() As String
            Get
                Return Me.vorfruchtartField
            End Get
            Set
                Me.vorfruchtartField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("gartenbau-vorfrucht", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property gartenbauvorfrucht() As String
            Get
                Return Me.gartenbauvorfruchtField
            End Get
            Set
                Me.gartenbauvorfruchtField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property folie() As Boolean
            Get
                Return Me.folieField
            End Get
            Set
                Me.folieField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property folieSpecified() As Boolean
            Get
                Return Me.folieFieldSpecified
            End Get
            Set
                Me.folieFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("beginn-anbausatz", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> _
        Public Property beginnanbausatz() As Date
            Get
                Return Me.beginnanbausatzField
            End Get
            Set
                Me.beginnanbausatzField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property beginnanbausatzSpecified() As Boolean
            Get
                Return Me.beginnanbausatzFieldSpecified
            End Get
            Set
                Me.beginnanbausatzFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("gueltigkeit-bei-satzweisem-anbau", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> _
        Public Property gueltigkeitbeisatzweisemanbau() As Date
            Get
                Return Me.gueltigkeitbeisatzweisemanbauField
            End Get
            Set
                Me.gueltigkeitbeisatzweisemanbauField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property gueltigkeitbeisatzweisemanbauSpecified() As Boolean
            Get
                Return Me.gueltigkeitbeisatzweisemanbauFieldSpecified
            End Get
            Set
                Me.gueltigkeitbeisatzweisemanbauFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("nmin-probenahmetiefe", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property nminprobenahmetiefe() As Decimal
            Get
                Return Me.nminprobenahmetiefeField
            End Get
            Set
                Me.nminprobenahmetiefeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property nminprobenahmetiefeSpecified() As Boolean
            Get
                Return Me.nminprobenahmetiefeFieldSpecified
            End Get
            Set
                Me.nminprobenahmetiefeFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("vorkultur-lfd-nr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer")> _
        Public Property vorkulturlfdnr() As String
            Get
                Return Me.vorkulturlfdnrField
            End Get
            Set
                Me.vorkulturlfdnrField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("lfd-nr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer")> _
        Public Property lfdnr() As String
            Get
                Return Me.lfdnrField
            End Get
            Set
                Me.lfdnrField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property duengungen() As anbauDuengungen
            Get
                ' Returns the stored container, so adding entries through it changes this anbau.
                Return Me.duengungenField
            End Get
            Set
                Me.duengungenField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)> _
    Public Class anbauDuengungen
        
        ''' <summary>
        ''' XmlElement on an array means no extra wrapper: each entry becomes a duengung element
        ''' directly inside the duengungen element of the anbau, unlike the wrapped list in
        ''' anbaukeineaufzeichnungspflicht.
        ''' </summary>
        Private duengungField() As duengung
        
        ''' <summary>
        ''' Written as keine-aktive-duengung. The class does not stop it from being true while
        ''' duengung entries are present; such combinations pass through unchecked.
        ''' </summary>
        Private keineaktiveduengungField As Boolean
        
        ''' <summary>
        ''' Controls whether keine-aktive-duengung is written; with False, the element is left out
        ''' even if the Boolean is True.
        ''' </summary>
        Private keineaktiveduengungFieldSpecified As Boolean
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("duengung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property duengung() As duengung()
            Get
                Return Me.duengungField
            End Get
            Set
                ' Stores the array reference as passed; Nothing means no duengung elements are
                ' written.
                Me.duengungField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("keine-aktive-duengung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property keineaktiveduengung() As Boolean
            Get
                Return Me.keineaktiveduengungField
            End Get
            Set
                Me.keineaktiveduengungField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property keineaktiveduengungSpecified() As Boolean
            Get
                Return Me.keineaktiveduengungFieldSpecified
            End Get
            Set
                Me.keineaktiveduengungFieldSpecified = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class duengung
        
        ''' <summary>
        ''' Written as duenger-bezeichnung; the plant-specific label has its own field below.
        ''' </summary>
        Private duengerbezeichnungField As String
        
        ''' <summary>
        ''' Written as duenger-bezeichnung-betrieb; Nothing omits it.
        ''' </summary>
        Private duengerbezeichnungbetriebField As String
        
        ''' <summary>
        ''' No presence flag, so presence in the output cannot be switched through a Specified
        ''' property.
        ''' </summary>
        Private naehrstofftraegerartField As naehrstofftraegerart
        
        ''' <summary>
        ''' No flag: menge-in-einheit-naehrstofftraeger-pro-ha is written on every serialization, as
        ''' 0 if never set.
        ''' </summary>
        Private mengeineinheitnaehrstofftraegerprohaField As Decimal
        
        ''' <summary>
        ''' Date-only element with no flag, so it is always written, and an unset field writes the
        ''' default Date (Date.MinValue); the time of day is dropped.
        ''' </summary>
        Private aufbringdatumField As Date
        
        ''' <summary>
        ''' Boolean marking the entry; with its flag False the element is omitted, which differs
        ''' from an explicit false.
        ''' </summary>
        Private mistduengungField As Boolean
        
        Private mistduengungFieldSpecified As Boolean
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("duenger-bezeichnung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property duengerbezeichnung() As String
            Get
                Return Me.duengerbezeichnungField
            End Get
            Set
                Me.duengerbezeichnungField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("duenger-bezeichnung-betrieb", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property duengerbezeichnungbetrieb() As String
            Get
                Return Me.duengerbezeichnungbetriebField
            End Get
            Set
                Me.duengerbezeichnungbetriebField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property naehrstofftraegerart() As naehrstofftraegerart
            Get
                Return Me.naehrstofftraegerartField
            End Get
            Set
                Me.naehrstofftraegerartField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("menge-in-einheit-naehrstofftraeger-pro-ha", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property mengeineinheitnaehrstofftraegerproha() As Decimal
            Get
                Return Me.mengeineinheitnaehrstofftraegerprohaField
            End Get
            Set
                Me.mengeineinheitnaehrstofftraegerprohaField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> _
        Public Property aufbringdatum() As Date
            Get
                Return Me.aufbringdatumField
            End Get
            Set
                Me.aufbringdatumField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property mistduengung() As Boolean
            Get
                Return Me.mistduengungField
            End Get
            Set
                ' Setting this alone leaves mistduengungSpecified unchanged, so the element still
                ' stays out of the output until the flag is set.
                Me.mistduengungField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property mistduengungSpecified() As Boolean
            Get
                Return Me.mistduengungFieldSpecified
            End Get
            Set
                Me.mistduengungFieldSpecified = value
            End Set
        End Property
    End Class
End Namespace
