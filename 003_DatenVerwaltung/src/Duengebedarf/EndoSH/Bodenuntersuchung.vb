' Carries the values of one bodenuntersuchung element for XmlSerializer, and every property is a
' direct pass-through to its private field. Most value-type elements are paired with an
' XmlIgnore'd ...Specified Boolean. XmlSerializer writes such an element only when its flag is
' True, and sets the flag to True when the element is present on reading, so the flag rather than
' the value tells whether the data was supplied. Setting a value never touches its flag, so
' callers must set both before serializing. analysedatum, gehaltp2o5 and humusklasse have no flag
' and are always written, with defaults when unset, while strings left as Nothing are omitted.
Namespace Duengebedarf.EndoSH

    ''' <summary>
    ''' Serializable also lets runtime formatters copy the private fields. DebuggerStepThrough makes
    ''' the debugger step over these trivial accessors instead of stopping in them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")> _
    <System.SerializableAttribute()> _
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    <System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class bodenuntersuchung

        ''' <summary>
        ''' Has no Specified partner, so it is always emitted. An unset value is written as the Date
        ''' default, the first day of year 1.
        ''' </summary>
        Private analysedatumField As Date

        Private analysenrField As String

        Private kalkbedarfField As Decimal

        ''' <summary>
        ''' Starts as False. A kalkbedarf set to, for example, 2.5 is still left out of the XML
        ''' until this flag is also set to True.
        ''' </summary>
        Private kalkbedarfFieldSpecified As Boolean

        Private bodenartgruppeField As String

        ''' <summary>
        ''' The element forms (gehaltk, gehaltmg, gehaltp) and the oxide forms (gehaltk2o,
        ''' gehaltmgo, gehaltp2o5) are separate stored values. Nothing here converts one into the
        ''' other or keeps them consistent.
        ''' </summary>
        Private gehaltkField As Decimal

        Private gehaltkFieldSpecified As Boolean

        Private gehaltk2oField As Decimal

        Private gehaltk2oFieldSpecified As Boolean

        Private gehaltkleichtField As Decimal

        Private gehaltkleichtFieldSpecified As Boolean

        Private gehaltmgField As Decimal

        Private gehaltmgFieldSpecified As Boolean

        Private gehaltmgoField As Decimal

        Private gehaltmgoFieldSpecified As Boolean

        Private gehaltpField As Decimal

        Private gehaltpFieldSpecified As Boolean

        ''' <summary>
        ''' Unlike gehaltp, this has no Specified flag, so it is always written. It is 0 when never
        ''' set, which a reader cannot tell apart from a measured zero.
        ''' </summary>
        Private gehaltp2o5Field As Decimal

        ''' <summary>
        ''' The three gehaltsklasse fields share one enum type. Each is optional through its own
        ''' flag, and when its flag is False the element is skipped regardless of the enum value
        ''' held.
        ''' </summary>
        Private gehaltsklassekField As gehaltsklasse

        Private gehaltsklassekFieldSpecified As Boolean

        Private gehaltsklassemgField As gehaltsklasse

        Private gehaltsklassemgFieldSpecified As Boolean

        Private gehaltsklassepField As gehaltsklasse

        Private gehaltsklassepFieldSpecified As Boolean

        ''' <summary>
        ''' gueltigvon and gueltigbis are independently optional. No code here checks that one comes
        ''' before the other.
        ''' </summary>
        Private gueltigbisField As Date

        Private gueltigbisFieldSpecified As Boolean

        Private gueltigvonField As Date

        Private gueltigvonFieldSpecified As Boolean

        Private humusgehaltField As Decimal

        Private humusgehaltFieldSpecified As Boolean

        ''' <summary>
        ''' There is no flag, so this is always written. If never assigned, it holds the enum's
        ''' zero-value member, which then appears in the output as if chosen.
        ''' </summary>
        Private humusklasseField As humusklasse

        Private laborField As String

        Private phwertField As Decimal

        Private phwertFieldSpecified As Boolean

        ''' <summary>
        ''' DataType date writes only the calendar date, so any time of day stored in the value is
        ''' dropped on output. Unqualified form writes the element without a namespace prefix.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> _
        Public Property analysedatum() As Date
            Get
                Return Me.analysedatumField
            End Get
            Set
                Me.analysedatumField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property analysenr() As String
            Get
                Return Me.analysenrField
            End Get
            Set
                Me.analysenrField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property kalkbedarf() As Decimal
            Get
                Return Me.kalkbedarfField
            End Get
            Set
                Me.kalkbedarfField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML. XmlSerializer pairs it with kalkbedarf
        ''' purely by the naming pattern &lt;property&gt;Specified, so renaming either side breaks
        ''' the pairing.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property kalkbedarfSpecified() As Boolean
            Get
                Return Me.kalkbedarfFieldSpecified
            End Get
            Set
                Me.kalkbedarfFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property bodenartgruppe() As String
            Get
                Return Me.bodenartgruppeField
            End Get
            Set
                Me.bodenartgruppeField = value
            End Set
        End Property

        ''' <summary>
        ''' The hyphenated element name is given explicitly because it cannot be an identifier.
        ''' Renaming the property leaves the XML unchanged, while editing this string changes the
        ''' element read and written.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("gehalt-k", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property gehaltk() As Decimal
            Get
                Return Me.gehaltkField
            End Get
            Set
                Me.gehaltkField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property gehaltkSpecified() As Boolean
            Get
                Return Me.gehaltkFieldSpecified
            End Get
            Set
                Me.gehaltkFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Like gehaltk, this is optional. Both may be present at once, and each is written only if
        ''' its own flag is True.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("gehalt-k2o", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property gehaltk2o() As Decimal
            Get
                Return Me.gehaltk2oField
            End Get
            Set
                Me.gehaltk2oField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property gehaltk2oSpecified() As Boolean
            Get
                Return Me.gehaltk2oFieldSpecified
            End Get
            Set
                Me.gehaltk2oFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("gehalt-k-leicht", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property gehaltkleicht() As Decimal
            Get
                Return Me.gehaltkleichtField
            End Get
            Set
                Me.gehaltkleichtField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property gehaltkleichtSpecified() As Boolean
            Get
                Return Me.gehaltkleichtFieldSpecified
            End Get
            Set
                Me.gehaltkleichtFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("gehalt-mg", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property gehaltmg() As Decimal
            Get
                Return Me.gehaltmgField
            End Get
            Set
                Me.gehaltmgField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property gehaltmgSpecified() As Boolean
            Get
                Return Me.gehaltmgFieldSpecified
            End Get
            Set
                Me.gehaltmgFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("gehalt-mgo", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property gehaltmgo() As Decimal
            Get
                Return Me.gehaltmgoField
            End Get
            Set
                Me.gehaltmgoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property gehaltmgoSpecified() As Boolean
            Get
                Return Me.gehaltmgoFieldSpecified
            End Get
            Set
                Me.gehaltmgoFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("gehalt-p", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property gehaltp() As Decimal
            Get
                Return Me.gehaltpField
            End Get
            Set
                Me.gehaltpField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property gehaltpSpecified() As Boolean
            Get
                Return Me.gehaltpFieldSpecified
            End Get
            Set
                Me.gehaltpFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' "gehalt-p2o5" is lower case here. XML names are case-sensitive, so it does not match an
        ''' element spelled with capitals.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("gehalt-p2o5", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property gehaltp2o5() As Decimal
            Get
                Return Me.gehaltp2o5Field
            End Get
            Set
                Me.gehaltp2o5Field = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("gehaltsklasse-k", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property gehaltsklassek() As gehaltsklasse
            Get
                Return Me.gehaltsklassekField
            End Get
            Set
                Me.gehaltsklassekField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property gehaltsklassekSpecified() As Boolean
            Get
                Return Me.gehaltsklassekFieldSpecified
            End Get
            Set
                Me.gehaltsklassekFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("gehaltsklasse-mg", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property gehaltsklassemg() As gehaltsklasse
            Get
                Return Me.gehaltsklassemgField
            End Get
            Set
                Me.gehaltsklassemgField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property gehaltsklassemgSpecified() As Boolean
            Get
                Return Me.gehaltsklassemgFieldSpecified
            End Get
            Set
                Me.gehaltsklassemgFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("gehaltsklasse-p", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property gehaltsklassep() As gehaltsklasse
            Get
                Return Me.gehaltsklassepField
            End Get
            Set
                Me.gehaltsklassepField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property gehaltsklassepSpecified() As Boolean
            Get
                Return Me.gehaltsklassepFieldSpecified
            End Get
            Set
                Me.gehaltsklassepFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("gueltig-bis", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> _
        Public Property gueltigbis() As Date
            Get
                Return Me.gueltigbisField
            End Get
            Set
                Me.gueltigbisField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property gueltigbisSpecified() As Boolean
            Get
                Return Me.gueltigbisFieldSpecified
            End Get
            Set
                Me.gueltigbisFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("gueltig-von", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> _
        Public Property gueltigvon() As Date
            Get
                Return Me.gueltigvonField
            End Get
            Set
                Me.gueltigvonField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property gueltigvonSpecified() As Boolean
            Get
                Return Me.gueltigvonFieldSpecified
            End Get
            Set
                Me.gueltigvonFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property humusgehalt() As Decimal
            Get
                Return Me.humusgehaltField
            End Get
            Set
                Me.humusgehaltField = value
            End Set
        End Property

        ''' <summary>
        ''' Pairs with humusgehalt. Note that the related humusklasse has no such flag and is
        ''' written even when this one is False.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property humusgehaltSpecified() As Boolean
            Get
                Return Me.humusgehaltFieldSpecified
            End Get
            Set
                Me.humusgehaltFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property humusklasse() As humusklasse
            Get
                Return Me.humusklasseField
            End Get
            Set
                Me.humusklasseField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property labor() As String
            Get
                Return Me.laborField
            End Get
            Set
                Me.laborField = value
            End Set
        End Property

        ''' <summary>
        ''' Decimal values are written with invariant formatting, so 6.5 becomes "6.5" whatever the
        ''' machine culture. No range is enforced on the value.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ph-wert", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property phwert() As Decimal
            Get
                Return Me.phwertField
            End Get
            Set
                Me.phwertField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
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
