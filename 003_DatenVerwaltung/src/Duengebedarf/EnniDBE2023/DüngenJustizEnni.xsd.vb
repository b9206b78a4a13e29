Option Explicit On

Namespace Duengebedarf.EnniDBE2023

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ansprechpartner
        
        ''' <summary>
        ''' These classes carry xsd's GeneratedCode attribute and are Partial. Extra members belong
        ''' in separate partial files, because regenerating replaces this one.
        ''' </summary>
        Private adresseField As adresse
        
        ''' <summary>
        ''' Unqualified form writes the adresse element in no namespace, even when the enclosing
        ''' document uses a target namespace. When this property is Nothing, XmlSerializer leaves
        ''' the element out instead of writing an empty one.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property adresse() As adresse
            Get
                ' Returns the stored instance itself, so edits made to the returned adresse change
                ' this contact's data directly.
                Return Me.adresseField
            End Get
            Set
                ' Keeps the reference as passed, so assigning one adresse object to two contacts
                ' means later edits show up in both.
                Me.adresseField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class adresse
        
        ''' <summary>
        ''' Elements are written in declaration order, which here is alphabetical. Moving a property
        ''' changes the element order in the file.
        ''' </summary>
        Private emailField As String
        
        ''' <summary>
        ''' Each private field backs one public property with the same stem. It holds Nothing until
        ''' it is set or read from XML.
        ''' </summary>
        Private faxnummerField As String
        
        Private firmaField As String
        
        Private mobilnummerField As String
        
        Private nachnameField As String
        
        Private ortField As String
        
        ''' <summary>
        ''' Held as a string, so postal codes keep leading zeros through a round trip.
        ''' </summary>
        Private plzField As String
        
        Private strasseField As String
        
        Private telefonnummerField As String
        
        Private vornameField As String
        
        ''' <summary>
        ''' Email, phone, mobile and fax values are stored as given; these properties check no
        ''' format.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property email() As String
            Get
                ' After deserialization this is Nothing when the element was missing and an empty
                ' string when the element was present but empty, so callers can tell the two cases
                ' apart.
                Return Me.emailField
            End Get
            Set
                ' Setting Nothing makes the serializer omit the email element, while an empty
                ' string still writes an empty element.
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
                ' The company name is independent of vorname and nachname. All three can be filled
                ' or empty together, because nothing here links them.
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
                ' For example, "01234" is written and read back as "01234", where an Integer would
                ' turn it into 1234. No length or digit check is applied, so any text is accepted.
                Return Me.plzField
            End Get
            Set
                Me.plzField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property strasse() As String
            Get
                ' The street is a single free-text element, and nothing here splits off a house
                ' number.
                Return Me.strasseField
            End Get
            Set
                Me.strasseField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property telefonnummer() As String
            Get
                ' Landline, mobile and fax numbers each go into their own element and are never
                ' merged or compared with one another.
                Return Me.telefonnummerField
            End Get
            Set
                Me.telefonnummerField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property vorname() As String
            Get
                ' Because vorname is the last declared property, it is written after telefonnummer
                ' and closes the contents of the adresse element.
                Return Me.vornameField
            End Get
            Set
                Me.vornameField = value
            End Set
        End Property
    End Class

End Namespace
