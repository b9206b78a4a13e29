' Maps an XML document with root element endo onto plain classes, so that
' System.Xml.Serialization.XmlSerializer can read and write it without hand-written parsing. The
' root holds a betrieb, an optional bezugsjahr, duengebedarf, dokumentation-der-duengung,
' n-170-begrenzung and a version attribute. n170begrenzung in turn owns one n170flaechen block,
' one n170betriebsdaten block and four repeating lists. The classes hold only fields behind
' get/set properties, so all behaviour comes from attributes: they fix element names, date and
' integer typing and list wrapping. Paired ...Specified flags decide whether optional value-type
' elements are written at all.
Option Strict Off
Option Explicit On

Imports System.Xml.Serialization

Namespace Duengebedarf.EndoSH

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=false)>  _
Partial Public Class endo
    
    ''' <summary>
    ''' Root of the document. XmlRoot with an empty namespace names the top element endo in no
    ''' namespace, and every child is written Unqualified, so no descendant carries a namespace
    ''' either. A reference-typed child left Nothing is left out of the output rather than written
    ''' as nil.
    ''' </summary>
    Private betriebField As betrieb
    
    ''' <summary>
    ''' Integer cannot be Nothing and defaults to 0, so whether the bezugsjahr element appears is
    ''' decided by bezugsjahrFieldSpecified, not by this value.
    ''' </summary>
    Private bezugsjahrField As Integer
    
    ''' <summary>
    ''' Read and set by the serializer through bezugsjahrSpecified. When it is False on writing,
    ''' bezugsjahr is omitted even if nonzero. On reading, it turns True only if the element was
    ''' present, which lets a caller tell a missing year from one that held 0.
    ''' </summary>
    Private bezugsjahrFieldSpecified As Boolean
    
    Private duengebedarfField As duengebedarf
    
    Private dokumentationderduengungField As dokumentationderduengung
    
    Private n170begrenzungField As n170begrenzung
    
    ''' <summary>
    ''' Written as an attribute of endo rather than as a child element, as the XmlAttribute on the
    ''' property below sets. Nothing leaves the attribute out.
    ''' </summary>
    Private versionField As String
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property betrieb() As betrieb
        Get
            ' Returns the stored reference itself, so changes made through the returned betrieb
            ' object show up in the next serialization without reassigning it.
            Return Me.betriebField
        End Get
        Set
            Me.betriebField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property bezugsjahr() As Integer
        Get
            Return Me.bezugsjahrField
        End Get
        Set
            Me.bezugsjahrField = value
        End Set
    End Property
    
    ''' <summary>
    ''' XmlIgnore keeps the flag from becoming an element of its own. The serializer still
    ''' recognises the name pattern bezugsjahr plus Specified, and uses the flag to control the
    ''' bezugsjahr element.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property bezugsjahrSpecified() As Boolean
        Get
            Return Me.bezugsjahrFieldSpecified
        End Get
        Set
            ' Assigning bezugsjahr alone leaves this flag False. Both must be set for the year to
            ' reach the XML.
            Me.bezugsjahrFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property duengebedarf() As duengebedarf
        Get
            Return Me.duengebedarfField
        End Get
        Set
            Me.duengebedarfField = value
        End Set
    End Property
    
    ''' <summary>
    ''' An explicit name is needed because XML element names may contain hyphens and VB identifiers
    ''' cannot. Renaming the property keeps dokumentation-der-duengung in the XML, but editing this
    ''' string changes the document format.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("dokumentation-der-duengung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property dokumentationderduengung() As dokumentationderduengung
        Get
            Return Me.dokumentationderduengungField
        End Get
        Set
            Me.dokumentationderduengungField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Same hyphen mapping for n-170-begrenzung; the content of that element is laid out by the
    ''' n170begrenzung class at the end of this namespace.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("n-170-begrenzung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property n170begrenzung() As n170begrenzung
        Get
            Return Me.n170begrenzungField
        End Get
        Set
            Me.n170begrenzungField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Only member of endo that becomes an XML attribute; all others are child elements.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property version() As String
        Get
            Return Me.versionField
        End Get
        Set
            Me.versionField = value
        End Set
    End Property
End Class


<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class betrieb
    
    ''' <summary>
    ''' Company block with contact person, site and number. Each is an optional element that is
    ''' dropped when Nothing, so an empty betrieb object still writes an empty betrieb element.
    ''' </summary>
    Private ansprechpartnerField As ansprechpartner
    
    Private betriebsstaetteField As betriebsstaette
    
    ''' <summary>
    ''' Stored as text, so leading zeros in the number survive a round trip unchanged.
    ''' </summary>
    Private betriebsnummerField As String
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property ansprechpartner() As ansprechpartner
        Get
            ' Hands out the stored ansprechpartner object directly, so edits made through it reach
            ' the serialized output.
            Return Me.ansprechpartnerField
        End Get
        Set
            Me.ansprechpartnerField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property betriebsstaette() As betriebsstaette
        Get
            Return Me.betriebsstaetteField
        End Get
        Set
            Me.betriebsstaetteField = value
        End Set
    End Property
    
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


<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class ansprechpartner
    
    ''' <summary>
    ''' Only wraps one adresse element. An ansprechpartner whose adresse is Nothing still
    ''' serializes, as an empty ansprechpartner element.
    ''' </summary>
    Private adresseField As adresse
    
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

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class adresse
    
    ''' <summary>
    ''' Every contact field of adresse is a String, and no format check happens in this class.
    ''' Whatever text is assigned to email, telephone, fax or mobile numbers is written as is, and a
    ''' Nothing field omits its element.
    ''' </summary>
    Private emailField As String
    
    Private faxnummerField As String
    
    Private firmaField As String
    
    Private mobilnummerField As String
    
    Private nachnameField As String
    
    Private ortField As String
    
    ''' <summary>
    ''' Held as text rather than a number, so a postcode with a leading zero keeps it on read and
    ''' write.
    ''' </summary>
    Private plzField As String
    
    Private strasseField As String
    
    Private telefonnummerField As String
    
    Private vornameField As String
    
    ''' <summary>
    ''' No explicit name is given, so the element name is the property name email. The same holds
    ''' for the other adresse properties below.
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
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property plz() As String
        Get
            ' Returns the raw postcode text exactly as it was read or assigned; no trimming or
            ' padding takes place.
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


<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(TypeName:="n170-betriebsdaten")>  _
Partial Public Class n170betriebsdaten
    
    ''' <summary>
    ''' The XmlType name only affects the schema type name and xsi:type. The element itself is still
    ''' named betriebsdaten by the property in n170begrenzung.
    ''' </summary>
    Private hofeigenebiogasanlageField As Boolean
    
    ''' <summary>
    ''' Needed because a Boolean cannot express absence. Unless this flag is set,
    ''' hofeigene-biogasanlage is not written even when it is True. After reading, a False flag
    ''' means the element was missing and hofeigenebiogasanlage holds its default False.
    ''' </summary>
    Private hofeigenebiogasanlageFieldSpecified As Boolean
    
    ''' <summary>
    ''' Maps the hyphenated element name onto the VB property. The value is written in XML boolean
    ''' form, true or false.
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
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property hofeigenebiogasanlageSpecified() As Boolean
        Get
            Return Me.hofeigenebiogasanlageFieldSpecified
        End Get
        Set
            ' Set by the serializer when the element is read, and by callers before writing;
            ' nothing else in the class changes it.
            Me.hofeigenebiogasanlageFieldSpecified = value
        End Set
    End Property
End Class


<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(TypeName:="n-170-organische-duenger-abgabe")>  _
Partial Public Class n170organischeduengerabgabe
    
    ''' <summary>
    ''' Delivery record with a fertiliser, a slip name, a date, a counterpart and three Decimal
    ''' amounts. Its members and element names match n170organischeduengeraufnahme, so the two
    ''' differ only in schema type name and in which list of n170begrenzung holds them.
    ''' </summary>
    Private duengerField As n170duenger
    
    Private lieferscheinbezeichnungField As String
    
    ''' <summary>
    ''' Has no Specified flag, so it is always written. A record whose date was never set goes out
    ''' as 0001-01-01, the default Date value.
    ''' </summary>
    Private lieferdatumField As Date
    
    ''' <summary>
    ''' Plain text, not a link to a betrieb object; nothing here checks it against any
    ''' betriebsnummer.
    ''' </summary>
    Private beteiligterbetriebField As String
    
    ''' <summary>
    ''' Decimal defaults to 0 and has no Specified flag, so 0 is written whenever the caller never
    ''' set a value. A reader cannot tell an explicit 0 from an unset amount.
    ''' </summary>
    Private mengeField As Decimal
    
    ''' <summary>
    ''' Follows the same always-written rule as menge, and so does gehaltp2o5 below.
    ''' </summary>
    Private gehaltngesamtField As Decimal
    
    Private gehaltp2o5Field As Decimal
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property duenger() As n170duenger
        Get
            ' Returns the shared n170duenger reference; the same object may be assigned to several
            ' records, and each one then writes its own copy of it in the XML.
            Return Me.duengerField
        End Get
        Set
            Me.duengerField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The element name needs the explicit hyphenated form lieferschein-bezeichnung; a Nothing
    ''' value omits the element.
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
    ''' DataType date makes the serializer write only the yyyy-MM-dd part. A time of day stored in
    ''' lieferdatum is dropped on output and comes back as midnight when read.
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
    ''' Explicit name gehalt-n-gesamt, because the hyphens cannot appear in the VB identifier.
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


<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(TypeName:="n-170-duenger")>  _
Partial Public Class n170duenger
    
    ''' <summary>
    ''' Fertiliser description used by both delivery record types through their duenger property, so
    ''' a change here alters the XML of both.
    ''' </summary>
    Private duengerbezeichnungField As String
    
    Private naehrstofftraegerartField As naehrstofftraegerart
    
    ''' <summary>
    ''' Maps duenger-bezeichnung; Nothing omits it, and an n170duenger with both members unset
    ''' writes an empty duenger element.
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


<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(TypeName:="n-170-organische-duenger-aufnahme")>  _
Partial Public Class n170organischeduengeraufnahme
    
    ''' <summary>
    ''' Counterpart of n170organischeduengerabgabe with the same members and element names. Keep the
    ''' two in step when changing either, since the XML of both lists relies on that.
    ''' </summary>
    Private duengerField As n170duenger
    
    Private lieferscheinbezeichnungField As String
    
    ''' <summary>
    ''' Same rule as the other record type: no Specified flag, so an unset date is written as
    ''' 0001-01-01.
    ''' </summary>
    Private lieferdatumField As Date
    
    Private beteiligterbetriebField As String
    
    ''' <summary>
    ''' Always written; an unset amount appears as 0 in the XML.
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
    ''' Date-only output: a lieferdatum holding a time of day round-trips to midnight of the same
    ''' day.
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
    ''' Decimal amounts are written with a dot as decimal separator, whatever the current culture,
    ''' because XmlSerializer uses invariant XML formatting.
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


<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(TypeName:="n-170-stallbilanz")>  _
Partial Public Class n170stallbilanz
    
    ''' <summary>
    ''' One row per animal group and stall. The counts and the two Decimal yields are written
    ''' unconditionally, except anzahltiere, which is omitted when Nothing.
    ''' </summary>
    Private tierbezeichnungField As String
    
    ''' <summary>
    ''' Held as String to match xs:integer, which has no fixed size. Callers must parse it
    ''' themselves before doing arithmetic with it.
    ''' </summary>
    Private anzahltiereField As String
    
    Private stallbezeichnungField As String
    
    ''' <summary>
    ''' No Specified flag, so 0 is written when unset; the same applies to tieranfallp2o5.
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
    ''' DataType integer ties the String property to xs:integer in the schema. The value itself is
    ''' still moved as text.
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
    ''' Maps tieranfall-n; like the other hyphenated names, the string here, not the property name,
    ''' decides the XML.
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


<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(TypeName:="n-170-tierhaltung")>  _
Partial Public Class n170tierhaltung
    
    ''' <summary>
    ''' Animal group entry with name, count, optional weidefaktor and weidetage.
    ''' </summary>
    Private tierbezeichnungField As String
    
    Private anzahltiereField As String
    
    ''' <summary>
    ''' Optional: written only while weidefaktorFieldSpecified is True, so a factor of 0 can be sent
    ''' explicitly by setting the flag.
    ''' </summary>
    Private weidefaktorField As Decimal
    
    ''' <summary>
    ''' Read and set through weidefaktorSpecified. After reading, False means the weidefaktor
    ''' element was absent and the field holds 0.
    ''' </summary>
    Private weidefaktorFieldSpecified As Boolean
    
    ''' <summary>
    ''' Unlike weidefaktor, this needs no Specified flag, because a Nothing string is simply not
    ''' written.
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
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property weidefaktor() As Decimal
        Get
            Return Me.weidefaktorField
        End Get
        Set
            Me.weidefaktorField = value
        End Set
    End Property
    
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
    ''' Same xs:integer typing as anzahltiere: the text is kept as given, and parsing is up to the
    ''' caller.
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


<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(TypeName:="n-170-flaechen")>  _
Partial Public Class n170flaechen
    
    ''' <summary>
    ''' All seven area values are optional Decimals, each paired with a Specified flag, so a partly
    ''' filled block is possible. With only flaecheackerbauSpecified True and flaecheackerbau 12.5,
    ''' the output holds just a flaeche-ackerbau element with text 12.5.
    ''' </summary>
    Private flaecheackerbauField As Decimal
    
    Private flaecheackerbauFieldSpecified As Boolean
    
    Private flaechegruenlandField As Decimal
    
    Private flaechegruenlandFieldSpecified As Boolean
    
    Private flaechegartenbauField As Decimal
    
    Private flaechegartenbauFieldSpecified As Boolean
    
    Private flaechekamitberuecksichtigungfuern170Field As Decimal
    
    Private flaechekamitberuecksichtigungfuern170FieldSpecified As Boolean
    
    ''' <summary>
    ''' The sum fields are stored values, not computed ones. Nothing here keeps flaechensummen170
    ''' equal to its parts, so whoever fills the object must compute it and also set its Specified
    ''' flag.
    ''' </summary>
    Private flaechensummen170Field As Decimal
    
    Private flaechensummen170FieldSpecified As Boolean
    
    ''' <summary>
    ''' Same as flaechensummen170: an independent stored value with its own Specified flag.
    ''' </summary>
    Private flaechensummeberuecksichtigungsfaehigeflaecheField As Decimal
    
    Private flaechensummeberuecksichtigungsfaehigeflaecheFieldSpecified As Boolean
    
    Private flaechekaohneberuecksichtigungfuern170Field As Decimal
    
    Private flaechekaohneberuecksichtigungfuern170FieldSpecified As Boolean
    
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
    ''' Setting flaecheackerbau does not set this flag; both must be set for the element to appear.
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
    ''' The long hyphenated element name is given explicitly, and it must match the XML exactly for
    ''' reading to pick the value up.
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
    
    <System.Xml.Serialization.XmlElementAttribute("flaechensumme-n-170", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property flaechensummen170() As Decimal
        Get
            Return Me.flaechensummen170Field
        End Get
        Set
            Me.flaechensummen170Field = value
        End Set
    End Property
    
    ''' <summary>
    ''' Flag for the sum element; leaving it False omits the sum even when flaechensummen170 holds a
    ''' nonzero value.
    ''' </summary>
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


<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(TypeName:="n-170-begrenzung")>  _
Partial Public Class n170begrenzung
    
    ''' <summary>
    ''' Collects the n-170 section: one area block, one betriebsdaten block and four repeating
    ''' lists. Each list is written as a wrapper element holding one child per array entry.
    ''' </summary>
    Private flaechenField As n170flaechen
    
    ''' <summary>
    ''' Nothing omits the tierhaltungen wrapper entirely, while an empty array writes an empty
    ''' wrapper. After reading, a missing wrapper leaves this Nothing, so loops over it need a
    ''' Nothing check.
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
    ''' IsNullable False on the item means no xsi:nil placeholder is written: a Nothing entry in the
    ''' array produces no tierhaltung element. The output count can therefore be lower than the
    ''' array length.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
     System.Xml.Serialization.XmlArrayItemAttribute("tierhaltung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
    Public Property tierhaltungen() As n170tierhaltung()
        Get
            ' Returns the array itself. Replacing an entry changes what is serialized, while
            ' adding entries needs a new, larger array assigned through the setter.
            Return Me.tierhaltungenField
        End Get
        Set
            Me.tierhaltungenField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Wrapper stallbilanzen with one stallbilanz child per array entry; Nothing entries are
    ''' skipped in the same way as for tierhaltungen.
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
    ''' Both wrapper and item names are given explicitly because they contain hyphens. An array of
    ''' two entries is written as one organische-duenger-aufnahmen element with two
    ''' organische-duenger-aufnahme children.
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
    ''' Same wrapping for outgoing records: the organische-duenger-abgaben wrapper with
    ''' organische-duenger-abgabe children, and no wrapper at all when the array is Nothing.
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
    ''' A single element, not a list. Left Nothing, no betriebsdaten element is written, and the
    ''' biogas flag inside it cannot be sent.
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
