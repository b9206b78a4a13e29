' Holds the four child elements of one beweidung record as a plain object that XmlSerializer fills
' when reading XML and reads back when writing it. Each property only passes its value to or from
' a private backing field, with no checks and no derived values.
Namespace Duengebedarf.EndoSH

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")> _
    <System.SerializableAttribute()> _
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    <System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class beweidung

        ''' <summary>
        ''' There is no weidetierartSpecified flag, so this enum element is always written. If it is
        ''' never set, it carries the enum's zero-value member.
        ''' </summary>
        Private weidetierartField As weidetierart

        ''' <summary>
        ''' Always serialized. If it is unset, it is written as 0, so the output cannot distinguish
        ''' a missing count of days from a real zero.
        ''' </summary>
        Private weidetageField As Decimal

        Private tieranzahlField As String

        Private bemerkungField As String

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property weidetierart() As weidetierart
            Get
                Return Me.weidetierartField
            End Get
            Set
                Me.weidetierartField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property weidetage() As Decimal
            Get
                Return Me.weidetageField
            End Get
            Set
                Me.weidetageField = value
            End Set
        End Property

        ''' <summary>
        ''' DataType integer maps xs:integer onto a String. Whole numbers larger than any .NET
        ''' integer type therefore fit without overflow. The setter does no parsing or checking.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer")> _
        Public Property tieranzahl() As String
            Get
                Return Me.tieranzahlField
            End Get
            Set
                Me.tieranzahlField = value
            End Set
        End Property

        ''' <summary>
        ''' A Nothing string makes XmlSerializer omit the element completely.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property bemerkung() As String
            Get
                Return Me.bemerkungField
            End Get
            Set
                Me.bemerkungField = value
            End Set
        End Property
    End Class

End Namespace
