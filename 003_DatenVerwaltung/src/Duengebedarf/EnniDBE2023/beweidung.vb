' Holds one grazing record so that XmlSerializer can read and write it. Each property only stores
' or returns its backing field. None of the members has a Specified partner, so every non-Nothing
' value is written. That includes the Decimal weidetage, which is written as 0 when it was never
' set.
Namespace Duengebedarf.EnniDBE2023


    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),
    System.SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code")>
        Partial Public Class beweidung

        Private weidetierartField As weidetierart

        ''' <summary>
        ''' Default is 0. With no Specified flag, an unset value and a real 0 produce the same
        ''' element.
        ''' </summary>
        Private weidetageField As Decimal

        Private tieranzahlField As String

        Private bemerkungField As String

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property weidetierart() As weidetierart
            Get
                Return Me.weidetierartField
            End Get
            Set(value As weidetierart)
                Me.weidetierartField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property weidetage() As Decimal
            Get
                Return Me.weidetageField
            End Get
            Set(value As Decimal)
                Me.weidetageField = value
            End Set
        End Property

        ''' <summary>
        ''' xs:integer has no upper bound, so the count is held as text rather than a fixed-size
        ''' number. The setter stores any string without checking it. DataType only gives the
        ''' serializer the schema type of the element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer")>
        Public Property tieranzahl() As String
            Get
                Return Me.tieranzahlField
            End Get
            Set(value As String)
                Me.tieranzahlField = value
            End Set
        End Property

        ''' <summary>
        ''' Left as Nothing, this optional text is not written as an element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public Property bemerkung() As String
            Get
                Return Me.bemerkungField
            End Get
            Set(value As String)
                Me.bemerkungField = value
            End Set
        End Property
    End Class

End Namespace
