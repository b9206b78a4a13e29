' Defines the object model that System.Xml.Serialization.XmlSerializer reads from and writes to
' for an XML document whose root element is enni. The classes carry data only, and every property
' just stores into or returns its private backing field. Data runs from the root down two
' branches: betrieb, then ansprechpartner, then adresse; and n-170-begrenzung, then its flaechen,
' four repeated lists and betriebsdaten. The only coordination the code needs is between a
' value-type property and its matching Specified flag: the serializer writes that element only
' while the flag is True, and sets the flag to True when it reads the element. Option Strict Off
' allows implicit narrowing conversions and late binding anywhere in the file, although every
' member here is explicitly typed.
Option Strict Off
Option Explicit On

Imports System.Xml.Serialization

Namespace Duengebedarf.EnniDBE2022

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=false)>  _
    Partial Public Class enni
        
        ''' <summary>
        ''' Root object for the enni element, with its XmlRoot declared in the empty namespace. It
        ''' holds the betrieb branch and the n-170-begrenzung branch. A reference child left as
        ''' Nothing is left out when writing, and stays Nothing after reading a document that lacks
        ''' that element.
        ''' </summary>
        Private betriebField As betrieb
        
        ''' <summary>
        ''' Integer is a value type, so this field reads 0 both when the document says 0 and when
        ''' the element is absent. Only bezugsjahrFieldSpecified tells those two cases apart.
        ''' </summary>
        Private bezugsjahrField As Integer
        
        ''' <summary>
        ''' Linked to bezugsjahr purely by the serializer's name pattern
        ''' "&lt;property&gt;Specified". Renaming either property breaks the pairing, and bezugsjahr
        ''' would then always be written.
        ''' </summary>
        Private bezugsjahrFieldSpecified As Boolean
        
        ''' <summary>
        ''' Reference to a duengebedarf object; the setter stores the caller's instance as is.
        ''' </summary>
        Private duengebedarfField As duengebedarf
        
        ''' <summary>
        ''' Serialized under the hyphenated element name given on its property, not under the field
        ''' or property name.
        ''' </summary>
        Private dokumentationderduengungField As dokumentationderduengung
        
        ''' <summary>
        ''' Entry point of the second branch, whose layout is defined by n170begrenzung further
        ''' down.
        ''' </summary>
        Private n170begrenzungField As n170begrenzung
        
        ''' <summary>
        ''' Carried as an XML attribute on the root rather than as a child element; Nothing means no
        ''' attribute is written.
        ''' </summary>
        Private versionField As String
        
        ''' <summary>
        ''' Unqualified form writes the child element without a namespace, matching the
        ''' empty-namespace root. With no explicit name, the element is called betrieb after the
        ''' property, so renaming this property changes the XML.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property betrieb() As betrieb
            Get
                ' The class is marked DebuggerStepThrough, so stepping in the debugger passes over
                ' these accessors; place a breakpoint inside one to stop here.
                Return Me.betriebField
            End Get
            Set
                ' The setter keeps the caller's object by reference without copying or checking
                ' it, so later edits to that object show up in this tree.
                Me.betriebField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written and read as xs:int text. If the input holds a number outside the Integer range,
        ''' deserialization throws instead of truncating.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property bezugsjahr() As Integer
            Get
                ' Returns the stored value even while bezugsjahrSpecified is False, so callers
                ' should check the flag before trusting a 0.
                Return Me.bezugsjahrField
            End Get
            Set
                ' Assigning a year here does not set bezugsjahrSpecified. If the flag stays False,
                ' no bezugsjahr element is written, whatever value was assigned.
                Me.bezugsjahrField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML, while the serializer still consults it
        ''' by name while writing and sets it while reading.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property bezugsjahrSpecified() As Boolean
            Get
                ' False after construction, so a fresh enni never writes bezugsjahr until a caller
                ' opts in.
                Return Me.bezugsjahrFieldSpecified
            End Get
            Set
                ' Setting this to True while bezugsjahr is still 0 writes an element holding 0,
                ' which a reader cannot tell apart from a deliberate 0.
                Me.bezugsjahrFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' The element name is taken from the property name, so this property must keep that exact
        ''' spelling to stay readable.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property duengebedarf() As duengebedarf
            Get
                ' Returns Nothing when the element was absent on read.
                Return Me.duengebedarfField
            End Get
            Set
                Me.duengebedarfField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The explicit name "dokumentation-der-duengung" decouples the XML from the property name,
        ''' so this property can be renamed without changing the document.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("dokumentation-der-duengung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property dokumentationderduengung() As dokumentationderduengung
            Get
                ' Nothing here means the element is omitted on write.
                Return Me.dokumentationderduengungField
            End Get
            Set
                Me.dokumentationderduengungField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Mapped to "n-170-begrenzung"; the whole second branch hangs off this one reference.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("n-170-begrenzung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property n170begrenzung() As n170begrenzung
            Get
                ' Returns the stored object itself, so changes made through the returned reference
                ' alter this enni.
                Return Me.n170begrenzungField
            End Get
            Set
                Me.n170begrenzungField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlAttribute with no name argument names the attribute version after the property.
        ''' </summary>
        <System.Xml.Serialization.XmlAttribute()>  _
        Public Property version() As String
            Get
                ' Nothing when the attribute was absent on read.
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class betrieb
        
        ''' <summary>
        ''' Container written as the betrieb element. The serializer emits its three children in the
        ''' order the properties are declared: ansprechpartner, betriebsstaette, betriebsnummer.
        ''' </summary>
        Private ansprechpartnerField As ansprechpartner
        
        ''' <summary>
        ''' Reference to a betriebsstaette object, stored and returned without copying.
        ''' </summary>
        Private betriebsstaetteField As betriebsstaette
        
        ''' <summary>
        ''' Held as text rather than a number, so nothing here parses it. Leading zeros in the input
        ''' survive a read followed by a write.
        ''' </summary>
        Private betriebsnummerField As String
        
        ''' <summary>
        ''' Element name defaults to ansprechpartner; Nothing omits it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property ansprechpartner() As ansprechpartner
            Get
                Return Me.ansprechpartnerField
            End Get
            Set
                Me.ansprechpartnerField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Element name defaults to betriebsstaette; Nothing omits it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property betriebsstaette() As betriebsstaette
            Get
                Return Me.betriebsstaetteField
            End Get
            Set
                Me.betriebsstaetteField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written last among betrieb's children. A Nothing value omits the element, while an empty
        ''' string writes an empty element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property betriebsnummer() As String
            Get
                Return Me.betriebsnummerField
            End Get
            Set
                Me.betriebsnummerField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ansprechpartner
        
        ''' <summary>
        ''' ansprechpartner wraps a single adresse. If adresse is Nothing but the ansprechpartner
        ''' object exists, an empty ansprechpartner element is still written.
        ''' </summary>
        Private adresseField As adresse
        
        ''' <summary>
        ''' Element name defaults to adresse after the property name.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property adresse() As adresse
            Get
                Return Me.adresseField
            End Get
            Set
                Me.adresseField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class adresse
        
        ''' <summary>
        ''' Ten optional text fields, written in declaration order from email to vorname. Each one
        ''' behaves the same way: Nothing omits the element, an empty string writes an empty
        ''' element, and neither the setters nor the serializer check the format.
        ''' </summary>
        Private emailField As String
        
        Private faxnummerField As String
        
        Private firmaField As String
        
        Private mobilnummerField As String
        
        Private nachnameField As String
        
        Private ortField As String
        
        ''' <summary>
        ''' Kept as a String, so values with leading zeros or letters round-trip unchanged.
        ''' </summary>
        Private plzField As String
        
        Private strasseField As String
        
        Private telefonnummerField As String
        
        Private vornameField As String
        
        ''' <summary>
        ''' The first element written inside adresse; the order of the properties below fixes the
        ''' order of the elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property faxnummer() As String
            Get
                Return Me.faxnummerField
            End Get
            Set
                Me.faxnummerField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property firma() As String
            Get
                Return Me.firmaField
            End Get
            Set
                Me.firmaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property mobilnummer() As String
            Get
                Return Me.mobilnummerField
            End Get
            Set
                Me.mobilnummerField = value
            End Set
        End Property
        
        ''' <summary>
        ''' No rule ties nachname, vorname and firma together; any subset may be set.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property nachname() As String
            Get
                Return Me.nachnameField
            End Get
            Set
                Me.nachnameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property ort() As String
            Get
                Return Me.ortField
            End Get
            Set
                Me.ortField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Stored and written exactly as given, with no normalization of spaces or length.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property plz() As String
            Get
                Return Me.plzField
            End Get
            Set
                Me.plzField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property strasse() As String
            Get
                Return Me.strasseField
            End Get
            Set
                Me.strasseField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Like faxnummer and mobilnummer, this is free text with no check on digits or
        ''' punctuation.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property telefonnummer() As String
            Get
                Return Me.telefonnummerField
            End Get
            Set
                Me.telefonnummerField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property vorname() As String
            Get
                Return Me.vornameField
            End Get
            Set
                Me.vornameField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="n170-betriebsdaten")>  _
    Partial Public Class n170betriebsdaten
        
        ''' <summary>
        ''' XmlType sets only the schema type name "n170-betriebsdaten". The element name comes from
        ''' the property that references this class, which is betriebsdaten in n170begrenzung.
        ''' </summary>
        Private hofeigenebiogasanlageField As Boolean
        
        ''' <summary>
        ''' Needed because False is also the Boolean default: without this flag, an unset value and
        ''' an explicit False would both be written as false.
        ''' </summary>
        Private hofeigenebiogasanlageFieldSpecified As Boolean
        
        ''' <summary>
        ''' Written as the xs:boolean text true or false under the hyphenated element name, and only
        ''' while hofeigenebiogasanlageSpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("hofeigene-biogasanlage", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property hofeigenebiogasanlage() As Boolean
            Get
                Return Me.hofeigenebiogasanlageField
            End Get
            Set
                Me.hofeigenebiogasanlageField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Reading a document that contains the element sets this to True, even when the element's
        ''' value is false.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property hofeigenebiogasanlageSpecified() As Boolean
            Get
                Return Me.hofeigenebiogasanlageFieldSpecified
            End Get
            Set
                Me.hofeigenebiogasanlageFieldSpecified = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="n-170-organische-duenger-abgabe")>  _
    Partial Public Class n170organischeduengerabgabe
        
        ''' <summary>
        ''' Mirrors n170organischeduengeraufnahme member for member; the two differ only in their
        ''' schema type name and in which list of n170begrenzung holds them. An edit to one usually
        ''' needs the same edit to the other.
        ''' </summary>
        Private duengerField As n170duenger
        
        Private lieferscheinbezeichnungField As String
        
        ''' <summary>
        ''' No Specified flag: an unset date is Date.MinValue and is still written, as the first day
        ''' of year one.
        ''' </summary>
        Private lieferdatumField As Date
        
        Private beteiligterbetriebField As String
        
        ''' <summary>
        ''' No Specified flag, so this is always written; an unset quantity appears as 0 rather than
        ''' being left out.
        ''' </summary>
        Private mengeField As Decimal
        
        ''' <summary>
        ''' Decimal keeps the text value exactly, with no binary rounding. Like menge, it is always
        ''' written and defaults to 0.
        ''' </summary>
        Private gehaltngesamtField As Decimal
        
        Private gehaltp2o5Field As Decimal
        
        ''' <summary>
        ''' The setter stores the given n170duenger reference. One object assigned to several
        ''' entries is written separately inside each entry, and reading back yields separate
        ''' objects.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property duenger() As n170duenger
            Get
                Return Me.duengerField
            End Get
            Set
                Me.duengerField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Explicit name "lieferschein-bezeichnung"; Nothing omits the element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("lieferschein-bezeichnung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property lieferscheinbezeichnung() As String
            Get
                Return Me.lieferscheinbezeichnungField
            End Get
            Set
                Me.lieferscheinbezeichnungField = value
            End Set
        End Property
        
        ''' <summary>
        ''' DataType "date" writes only the calendar date, yyyy-MM-dd, so any time of day on the
        ''' stored value is dropped on write.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
        Public Property lieferdatum() As Date
            Get
                Return Me.lieferdatumField
            End Get
            Set
                Me.lieferdatumField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Held as plain text; nothing here resolves or checks it against betrieb.betriebsnummer.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("beteiligter-betrieb", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property beteiligterbetrieb() As String
            Get
                Return Me.beteiligterbetriebField
            End Get
            Set
                Me.beteiligterbetriebField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Decimal is written in invariant culture with a dot separator, regardless of the current
        ''' thread culture.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property menge() As Decimal
            Get
                Return Me.mengeField
            End Get
            Set
                Me.mengeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Always written; stays 0 unless a caller sets it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("gehalt-n-gesamt", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property gehaltngesamt() As Decimal
            Get
                Return Me.gehaltngesamtField
            End Get
            Set
                Me.gehaltngesamtField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Like gehaltngesamt, always written and independent of menge; no product or total is
        ''' computed here.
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
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="n-170-duenger")>  _
    Partial Public Class n170duenger
        
        ''' <summary>
        ''' Names a duenger by text plus a naehrstofftraegerart value. It is reused by both
        ''' n170organischeduengerabgabe and n170organischeduengeraufnahme.
        ''' </summary>
        Private duengerbezeichnungField As String
        
        ''' <summary>
        ''' Stored as given; this class adds no rules to it.
        ''' </summary>
        Private naehrstofftraegerartField As naehrstofftraegerart
        
        ''' <summary>
        ''' Nothing omits the element; an empty string writes it empty.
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
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property naehrstofftraegerart() As naehrstofftraegerart
            Get
                Return Me.naehrstofftraegerartField
            End Get
            Set
                Me.naehrstofftraegerartField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="n-170-organische-duenger-aufnahme")>  _
    Partial Public Class n170organischeduengeraufnahme
        
        ''' <summary>
        ''' Same layout as n170organischeduengerabgabe, so the notes on its fields apply here too.
        ''' </summary>
        Private duengerField As n170duenger
        
        Private lieferscheinbezeichnungField As String
        
        ''' <summary>
        ''' Unset, this is Date.MinValue and is written, because no Specified flag exists for it.
        ''' </summary>
        Private lieferdatumField As Date
        
        Private beteiligterbetriebField As String
        
        ''' <summary>
        ''' Always written, 0 when unset.
        ''' </summary>
        Private mengeField As Decimal
        
        Private gehaltngesamtField As Decimal
        
        Private gehaltp2o5Field As Decimal
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property duenger() As n170duenger
            Get
                Return Me.duengerField
            End Get
            Set
                Me.duengerField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("lieferschein-bezeichnung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property lieferscheinbezeichnung() As String
            Get
                Return Me.lieferscheinbezeichnungField
            End Get
            Set
                Me.lieferscheinbezeichnungField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The time part is lost on write, since only xs:date is emitted.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
        Public Property lieferdatum() As Date
            Get
                Return Me.lieferdatumField
            End Get
            Set
                Me.lieferdatumField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("beteiligter-betrieb", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property beteiligterbetrieb() As String
            Get
                Return Me.beteiligterbetriebField
            End Get
            Set
                Me.beteiligterbetriebField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property menge() As Decimal
            Get
                Return Me.mengeField
            End Get
            Set
                Me.mengeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Always written, 0 when unset.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("gehalt-n-gesamt", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property gehaltngesamt() As Decimal
            Get
                Return Me.gehaltngesamtField
            End Get
            Set
                Me.gehaltngesamtField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Always written, 0 when unset.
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
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="n-170-stallbilanz")>  _
    Partial Public Class n170stallbilanz
        
        ''' <summary>
        ''' One entry of the stallbilanzen list. Both text fields are optional, while both decimal
        ''' fields are always written.
        ''' </summary>
        Private tierbezeichnungField As String
        
        ''' <summary>
        ''' An xs:integer value carried as a String, so this class never converts or range-checks
        ''' it. A non-numeric string set here would be written as is.
        ''' </summary>
        Private anzahltiereField As String
        
        Private stallbezeichnungField As String
        
        ''' <summary>
        ''' No Specified flag, so this is written as 0 when unset.
        ''' </summary>
        Private tieranfallnField As Decimal
        
        Private tieranfallp2o5Field As Decimal
        
        <System.Xml.Serialization.XmlElementAttribute("tier-bezeichnung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property tierbezeichnung() As String
            Get
                Return Me.tierbezeichnungField
            End Get
            Set
                Me.tierbezeichnungField = value
            End Set
        End Property
        
        ''' <summary>
        ''' DataType "integer" only labels the schema type; the property stays a String, and callers
        ''' parse it themselves.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("anzahl-tiere", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer")>  _
        Public Property anzahltiere() As String
            Get
                Return Me.anzahltiereField
            End Get
            Set
                Me.anzahltiereField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Optional text; Nothing omits it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("stall-bezeichnung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property stallbezeichnung() As String
            Get
                Return Me.stallbezeichnungField
            End Get
            Set
                Me.stallbezeichnungField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Always written; independent of anzahltiere, since nothing here multiplies or checks
        ''' them.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("tieranfall-n", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property tieranfalln() As Decimal
            Get
                Return Me.tieranfallnField
            End Get
            Set
                Me.tieranfallnField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("tieranfall-p2o5", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property tieranfallp2o5() As Decimal
            Get
                Return Me.tieranfallp2o5Field
            End Get
            Set
                Me.tieranfallp2o5Field = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="n-170-tierhaltung")>  _
    Partial Public Class n170tierhaltung
        
        ''' <summary>
        ''' One entry of the tierhaltungen list. weidefaktor is the only member gated by a Specified
        ''' flag; weidetage is text and is simply omitted when Nothing.
        ''' </summary>
        Private tierbezeichnungField As String
        
        Private anzahltiereField As String
        
        ''' <summary>
        ''' Paired with weidefaktorFieldSpecified, so an unset factor is left out instead of being
        ''' written as 0.
        ''' </summary>
        Private weidefaktorField As Decimal
        
        Private weidefaktorFieldSpecified As Boolean
        
        ''' <summary>
        ''' xs:integer kept as a String, with the same rule as anzahltiere: no conversion or range
        ''' check here.
        ''' </summary>
        Private weidetageField As String
        
        <System.Xml.Serialization.XmlElementAttribute("tier-bezeichnung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property tierbezeichnung() As String
            Get
                Return Me.tierbezeichnungField
            End Get
            Set
                Me.tierbezeichnungField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("anzahl-tiere", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer")>  _
        Public Property anzahltiere() As String
            Get
                Return Me.anzahltiereField
            End Get
            Set
                Me.anzahltiereField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written only while weidefaktorSpecified is True. Setting the factor to a value with the
        ''' flag still False writes nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property weidefaktor() As Decimal
            Get
                Return Me.weidefaktorField
            End Get
            Set
                Me.weidefaktorField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Set to True by the serializer whenever the document contains weidefaktor.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property weidefaktorSpecified() As Boolean
            Get
                Return Me.weidefaktorFieldSpecified
            End Get
            Set
                Me.weidefaktorFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Nothing omits this element, which gives it the same optional behaviour as weidefaktor
        ''' without needing a flag.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer")>  _
        Public Property weidetage() As String
            Get
                Return Me.weidetageField
            End Get
            Set
                Me.weidetageField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="n-170-flaechen")>  _
    Partial Public Class n170flaechen
        
        ''' <summary>
        ''' Seven independent Decimal values, each with its own Specified flag. Any subset may be
        ''' written, and a value whose flag is False is dropped on write even when it is non-zero.
        ''' </summary>
        Private flaecheackerbauField As Decimal
        
        ''' <summary>
        ''' False by default; it must be set alongside flaecheackerbau for that element to appear.
        ''' </summary>
        Private flaecheackerbauFieldSpecified As Boolean
        
        Private flaechegruenlandField As Decimal
        
        Private flaechegruenlandFieldSpecified As Boolean
        
        Private flaechegartenbauField As Decimal
        
        Private flaechegartenbauFieldSpecified As Boolean
        
        Private flaechekamitberuecksichtigungfuern170Field As Decimal
        
        Private flaechekamitberuecksichtigungfuern170FieldSpecified As Boolean
        
        ''' <summary>
        ''' Stored exactly as given; no member derives it from the individual areas. A caller that
        ''' changes an area must also update this sum and set its flag.
        ''' </summary>
        Private flaechensummen170Field As Decimal
        
        Private flaechensummen170FieldSpecified As Boolean
        
        ''' <summary>
        ''' Like flaechensummen170, this is a stored figure, not computed and not checked against
        ''' the other areas.
        ''' </summary>
        Private flaechensummeberuecksichtigungsfaehigeflaecheField As Decimal
        
        Private flaechensummeberuecksichtigungsfaehigeflaecheFieldSpecified As Boolean
        
        ''' <summary>
        ''' Independent of flaechekamitberuecksichtigungfuern170; nothing here requires either one
        ''' to be present or prevents both.
        ''' </summary>
        Private flaechekaohneberuecksichtigungfuern170Field As Decimal
        
        Private flaechekaohneberuecksichtigungfuern170FieldSpecified As Boolean
        
        ''' <summary>
        ''' Explicit hyphenated element names on these properties let them be renamed without
        ''' changing the XML.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("flaeche-ackerbau", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property flaecheackerbau() As Decimal
            Get
                Return Me.flaecheackerbauField
            End Get
            Set
                Me.flaecheackerbauField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The serializer finds this flag by the name pattern, so it must stay exactly
        ''' "flaecheackerbauSpecified".
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property flaecheackerbauSpecified() As Boolean
            Get
                Return Me.flaecheackerbauFieldSpecified
            End Get
            Set
                Me.flaecheackerbauFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("flaeche-gruenland", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property flaechegruenland() As Decimal
            Get
                Return Me.flaechegruenlandField
            End Get
            Set
                Me.flaechegruenlandField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Set to True on read whenever flaeche-gruenland appears, even if its value is 0.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property flaechegruenlandSpecified() As Boolean
            Get
                Return Me.flaechegruenlandFieldSpecified
            End Get
            Set
                Me.flaechegruenlandFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("flaeche-gartenbau", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property flaechegartenbau() As Decimal
            Get
                Return Me.flaechegartenbauField
            End Get
            Set
                Me.flaechegartenbauField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property flaechegartenbauSpecified() As Boolean
            Get
                Return Me.flaechegartenbauFieldSpecified
            End Get
            Set
                Me.flaechegartenbauFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written only while flaechekamitberuecksichtigungfuern170Specified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("flaeche-ka-mit-beruecksichtigung-fuer-n-170", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property flaechekamitberuecksichtigungfuern170() As Decimal
            Get
                Return Me.flaechekamitberuecksichtigungfuern170Field
            End Get
            Set
                Me.flaechekamitberuecksichtigungfuern170Field = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property flaechekamitberuecksichtigungfuern170Specified() As Boolean
            Get
                Return Me.flaechekamitberuecksichtigungfuern170FieldSpecified
            End Get
            Set
                Me.flaechekamitberuecksichtigungfuern170FieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' The value is written only when flaechensummen170Specified is also True.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("flaechensumme-n-170", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property flaechensummen170() As Decimal
            Get
                Return Me.flaechensummen170Field
            End Get
            Set
                Me.flaechensummen170Field = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property flaechensummen170Specified() As Boolean
            Get
                Return Me.flaechensummen170FieldSpecified
            End Get
            Set
                Me.flaechensummen170FieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("flaechensumme-beruecksichtigungsfaehige-flaeche", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property flaechensummeberuecksichtigungsfaehigeflaeche() As Decimal
            Get
                Return Me.flaechensummeberuecksichtigungsfaehigeflaecheField
            End Get
            Set
                Me.flaechensummeberuecksichtigungsfaehigeflaecheField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property flaechensummeberuecksichtigungsfaehigeflaecheSpecified() As Boolean
            Get
                Return Me.flaechensummeberuecksichtigungsfaehigeflaecheFieldSpecified
            End Get
            Set
                Me.flaechensummeberuecksichtigungsfaehigeflaecheFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written only while its Specified flag is True, like the other six areas.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("flaeche-ka-ohne-beruecksichtigung-fuer-n-170", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property flaechekaohneberuecksichtigungfuern170() As Decimal
            Get
                Return Me.flaechekaohneberuecksichtigungfuern170Field
            End Get
            Set
                Me.flaechekaohneberuecksichtigungfuern170Field = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property flaechekaohneberuecksichtigungfuern170Specified() As Boolean
            Get
                Return Me.flaechekaohneberuecksichtigungfuern170FieldSpecified
            End Get
            Set
                Me.flaechekaohneberuecksichtigungfuern170FieldSpecified = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="n-170-begrenzung")>  _
    Partial Public Class n170begrenzung
        
        ''' <summary>
        ''' Groups the second branch. A single flaechen object and betriebsdaten surround four
        ''' repeated lists, each written as a wrapper element that contains its items.
        ''' </summary>
        Private flaechenField As n170flaechen
        
        ''' <summary>
        ''' Each list is an array rather than a collection, so a caller adds entries by building a
        ''' new array and assigning it.
        ''' </summary>
        Private tierhaltungenField() As n170tierhaltung
        
        Private stallbilanzenField() As n170stallbilanz
        
        Private organischeduengeraufnahmenField() As n170organischeduengeraufnahme
        
        Private organischeduengerabgabenField() As n170organischeduengerabgabe
        
        Private betriebsdatenField As n170betriebsdaten
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property flaechen() As n170flaechen
            Get
                Return Me.flaechenField
            End Get
            Set
                Me.flaechenField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlArray writes a tierhaltungen wrapper with one tierhaltung element per entry. Nothing
        ''' omits the wrapper, an empty array writes an empty wrapper, and Nothing entries are
        ''' skipped because IsNullable is false.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.Xml.Serialization.XmlArrayItemAttribute("tierhaltung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
        Public Property tierhaltungen() As n170tierhaltung()
            Get
                ' Returns the stored array itself, so writing into its slots changes this object
                ' directly.
                Return Me.tierhaltungenField
            End Get
            Set
                Me.tierhaltungenField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same wrapper rules as tierhaltungen, with items named stallbilanz.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.Xml.Serialization.XmlArrayItemAttribute("stallbilanz", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
        Public Property stallbilanzen() As n170stallbilanz()
            Get
                Return Me.stallbilanzenField
            End Get
            Set
                Me.stallbilanzenField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Both the wrapper and item names are hyphenated, so they stay fixed if the property is
        ''' renamed. The items use n170organischeduengeraufnahme.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute("organische-duenger-aufnahmen", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.Xml.Serialization.XmlArrayItemAttribute("organische-duenger-aufnahme", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
        Public Property organischeduengeraufnahmen() As n170organischeduengeraufnahme()
            Get
                Return Me.organischeduengeraufnahmenField
            End Get
            Set
                Me.organischeduengeraufnahmenField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same wrapper rules, with items of type n170organischeduengerabgabe named
        ''' "organische-duenger-abgabe".
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute("organische-duenger-abgaben", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.Xml.Serialization.XmlArrayItemAttribute("organische-duenger-abgabe", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
        Public Property organischeduengerabgaben() As n170organischeduengerabgabe()
            Get
                Return Me.organischeduengerabgabenField
            End Get
            Set
                Me.organischeduengerabgabenField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written after the four lists, in declaration order, under the element name
        ''' betriebsdaten.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property betriebsdaten() As n170betriebsdaten
            Get
                Return Me.betriebsdatenField
            End Get
            Set
                Me.betriebsdatenField = value
            End Set
        End Property
    End Class
End Namespace
