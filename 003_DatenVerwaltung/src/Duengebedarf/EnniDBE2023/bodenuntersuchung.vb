' Carries the result of one soil analysis as a flat XmlSerializer class. Plain get/set properties
' map to elements, and attribute arguments supply names with hyphens such as gehalt-k or ph-wert.
' Most value-typed members come in pairs: a value field and a Boolean Specified field. The
' serializer writes the element only when the flag is True, and it sets the flag to True when the
' element is read back. Setting a value never raises its flag, so callers must set both. A few
' members have no flag and are written every time.
Namespace Duengebedarf.EnniDBE2023


    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Partial Public Class bodenuntersuchung

        ''' <summary>
        ''' Only the date part is written (see the attribute on analysedatum). Default is
        ''' Date.MinValue, which is still written because there is no Specified flag.
        ''' </summary>
        Private analysedatumField As Date

        Private analysenrField As String

        Private kalkbedarfField As Decimal

        ''' <summary>
        ''' Pairs with kalkbedarfField. While False, kalkbedarf is left out of the XML, whatever
        ''' number the field holds.
        ''' </summary>
        Private kalkbedarfFieldSpecified As Boolean

        Private bodenartgruppeField As String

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

        ''' <summary>
        ''' Unlike the other nutrient values, gehaltp has no Specified partner. It is always
        ''' written, as 0 when nothing was assigned.
        ''' </summary>
        Private gehaltpField As Decimal

        Private gehaltp2o5Field As Decimal

        Private gehaltp2o5FieldSpecified As Boolean

        ''' <summary>
        ''' The three class fields for k, mg and p share the one gehaltsklasse type. Each has its
        ''' own flag, so any of them can be present alone.
        ''' </summary>
        Private gehaltsklassekField As gehaltsklasse

        Private gehaltsklassekFieldSpecified As Boolean

        Private gehaltsklassemgField As gehaltsklasse

        Private gehaltsklassemgFieldSpecified As Boolean

        Private gehaltsklassepField As gehaltsklasse

        Private gehaltsklassepFieldSpecified As Boolean

        ''' <summary>
        ''' The two validity dates are independent optional values. Nothing here checks that
        ''' gueltigvon lies before gueltigbis.
        ''' </summary>
        Private gueltigbisField As Date

        Private gueltigbisFieldSpecified As Boolean

        Private gueltigvonField As Date

        Private gueltigvonFieldSpecified As Boolean

        Private humusgehaltField As Decimal

        Private humusgehaltFieldSpecified As Boolean

        ''' <summary>
        ''' No Specified flag: humusklasse is written every time, even when only humusgehalt was
        ''' meant to be sent.
        ''' </summary>
        Private humusklasseField As humusklasse

        Private laborField As String

        Private phwertField As Decimal

        Private phwertFieldSpecified As Boolean

        ''' <summary>
        ''' DataType "date" makes the serializer write xs:date. For example, a value holding a date
        ''' with 14:30 as its time comes out as the date alone, and the time is lost on the round
        ''' trip.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> _
        Public Property analysedatum() As Date
            Get
                Return Me.analysedatumField
            End Get
            Set(value As Date)
                Me.analysedatumField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property analysenr() As String
            Get
                Return Me.analysenrField
            End Get
            Set(value As String)
                Me.analysenrField = value
            End Set
        End Property

        ''' <summary>
        ''' The setter only stores the number. A caller that sets kalkbedarf = 3.5 but leaves
        ''' kalkbedarfSpecified False gets no kalkbedarf element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property kalkbedarf() As Decimal
            Get
                Return Me.kalkbedarfField
            End Get
            Set(value As Decimal)
                Me.kalkbedarfField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML. The serializer still finds it by its
        ''' name pattern, the member name plus Specified, and uses it to decide whether kalkbedarf
        ''' is written.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property kalkbedarfSpecified() As Boolean
            Get
                Return Me.kalkbedarfFieldSpecified
            End Get
            Set(value As Boolean)
                Me.kalkbedarfFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property bodenartgruppe() As String
            Get
                Return Me.bodenartgruppeField
            End Get
            Set(value As String)
                Me.bodenartgruppeField = value
            End Set
        End Property

        ''' <summary>
        ''' The first argument sets the element name. XML allows the hyphen, but a VB identifier
        ''' cannot contain one, so property and element names differ.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("gehalt-k", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property gehaltk() As Decimal
            Get
                Return Me.gehaltkField
            End Get
            Set(value As Decimal)
                Me.gehaltkField = value
            End Set
        End Property

        ''' <summary>
        ''' Example: gehaltk = 12.5 with this flag False writes nothing. Setting it True writes
        ''' &lt;gehalt-k&gt;12.5&lt;/gehalt-k&gt;. After reading a document that contains gehalt-k,
        ''' it is True.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property gehaltkSpecified() As Boolean
            Get
                Return Me.gehaltkFieldSpecified
            End Get
            Set(value As Boolean)
                Me.gehaltkFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Kept beside gehaltk as its own element. The class does no conversion between the two
        ''' forms, so each must be filled separately.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("gehalt-k2o", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property gehaltk2o() As Decimal
            Get
                Return Me.gehaltk2oField
            End Get
            Set(value As Decimal)
                Me.gehaltk2oField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property gehaltk2oSpecified() As Boolean
            Get
                Return Me.gehaltk2oFieldSpecified
            End Get
            Set(value As Boolean)
                Me.gehaltk2oFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Written under the name gehalt-k-leicht. It is optional through its own flag and is
        ''' independent of gehaltk and gehaltk2o.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("gehalt-k-leicht", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property gehaltkleicht() As Decimal
            Get
                Return Me.gehaltkleichtField
            End Get
            Set(value As Decimal)
                Me.gehaltkleichtField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property gehaltkleichtSpecified() As Boolean
            Get
                Return Me.gehaltkleichtFieldSpecified
            End Get
            Set(value As Boolean)
                Me.gehaltkleichtFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("gehalt-mg", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property gehaltmg() As Decimal
            Get
                Return Me.gehaltmgField
            End Get
            Set(value As Decimal)
                Me.gehaltmgField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property gehaltmgSpecified() As Boolean
            Get
                Return Me.gehaltmgFieldSpecified
            End Get
            Set(value As Boolean)
                Me.gehaltmgFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Like the potassium pair, mg and mgo are separate optional elements with separate flags.
        ''' No value is derived from the other.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("gehalt-mgo", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property gehaltmgo() As Decimal
            Get
                Return Me.gehaltmgoField
            End Get
            Set(value As Decimal)
                Me.gehaltmgoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property gehaltmgoSpecified() As Boolean
            Get
                Return Me.gehaltmgoFieldSpecified
            End Get
            Set(value As Boolean)
                Me.gehaltmgoFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Always written because there is no gehaltpSpecified. A record that only knows gehaltp2o5
        ''' still emits gehalt-p with 0.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("gehalt-p", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property gehaltp() As Decimal
            Get
                Return Me.gehaltpField
            End Get
            Set(value As Decimal)
                Me.gehaltpField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("gehalt-p2o5", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property gehaltp2o5() As Decimal
            Get
                Return Me.gehaltp2o5Field
            End Get
            Set(value As Decimal)
                Me.gehaltp2o5Field = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property gehaltp2o5Specified() As Boolean
            Get
                Return Me.gehaltp2o5FieldSpecified
            End Get
            Set(value As Boolean)
                Me.gehaltp2o5FieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' The property returns the field whether or not the flag is set. Readers should check
        ''' gehaltsklassekSpecified before trusting the value after deserialization.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("gehaltsklasse-k", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property gehaltsklassek() As gehaltsklasse
            Get
                Return Me.gehaltsklassekField
            End Get
            Set(value As gehaltsklasse)
                Me.gehaltsklassekField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property gehaltsklassekSpecified() As Boolean
            Get
                Return Me.gehaltsklassekFieldSpecified
            End Get
            Set(value As Boolean)
                Me.gehaltsklassekFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("gehaltsklasse-mg", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property gehaltsklassemg() As gehaltsklasse
            Get
                Return Me.gehaltsklassemgField
            End Get
            Set(value As gehaltsklasse)
                Me.gehaltsklassemgField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property gehaltsklassemgSpecified() As Boolean
            Get
                Return Me.gehaltsklassemgFieldSpecified
            End Get
            Set(value As Boolean)
                Me.gehaltsklassemgFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("gehaltsklasse-p", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property gehaltsklassep() As gehaltsklasse
            Get
                Return Me.gehaltsklassepField
            End Get
            Set(value As gehaltsklasse)
                Me.gehaltsklassepField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property gehaltsklassepSpecified() As Boolean
            Get
                Return Me.gehaltsklassepFieldSpecified
            End Get
            Set(value As Boolean)
                Me.gehaltsklassepFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Written as date only, and only while gueltigbisSpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("gueltig-bis", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>
        Public Property gueltigbis() As Date
            Get
                Return Me.gueltigbisField
            End Get
            Set(value As Date)
                Me.gueltigbisField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property gueltigbisSpecified() As Boolean
            Get
                Return Me.gueltigbisFieldSpecified
            End Get
            Set(value As Boolean)
                Me.gueltigbisFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Same date-only handling as gueltigbis, with its own flag.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("gueltig-von", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>
        Public Property gueltigvon() As Date
            Get
                Return Me.gueltigvonField
            End Get
            Set(value As Date)
                Me.gueltigvonField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property gueltigvonSpecified() As Boolean
            Get
                Return Me.gueltigvonFieldSpecified
            End Get
            Set(value As Boolean)
                Me.gueltigvonFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Optional through humusgehaltSpecified. Its class counterpart humusklasse has no flag.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property humusgehalt() As Decimal
            Get
                Return Me.humusgehaltField
            End Get
            Set(value As Decimal)
                Me.humusgehaltField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property humusgehaltSpecified() As Boolean
            Get
                Return Me.humusgehaltFieldSpecified
            End Get
            Set(value As Boolean)
                Me.humusgehaltFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Emitted every time, since this field has no Specified partner.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property humusklasse() As humusklasse
            Get
                Return Me.humusklasseField
            End Get
            Set(value As humusklasse)
                Me.humusklasseField = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing leaves the element out. An empty string is written as an empty element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property labor() As String
            Get
                Return Me.laborField
            End Get
            Set(value As String)
                Me.laborField = value
            End Set
        End Property

        ''' <summary>
        ''' Element name ph-wert. A pH of 0 is written only if phwertSpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ph-wert", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property phwert() As Decimal
            Get
                Return Me.phwertField
            End Get
            Set(value As Decimal)
                Me.phwertField = value
            End Set
        End Property

        ''' <summary>
        ''' Set to True by the serializer when ph-wert appears in the input. Stays False when it is
        ''' missing, in which case phwert keeps 0.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property phwertSpecified() As Boolean
            Get
                Return Me.phwertFieldSpecified
            End Get
            Set(value As Boolean)
                Me.phwertFieldSpecified = value
            End Set
        End Property
    End Class

End Namespace
