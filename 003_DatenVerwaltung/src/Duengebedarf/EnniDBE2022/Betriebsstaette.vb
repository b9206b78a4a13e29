' Holds the address of a business site as a class mapped by XmlSerializer, with one unqualified
' adresse child element whose value the property stores and returns unchanged.
Namespace Duengebedarf.EnniDBE2022
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")>
Partial Public Class betriebsstaette

    Private adresseField As adresse

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property adresse() As adresse
        Get
            Return Me.adresseField
        End Get
        Set
            Me.adresseField = value
        End Set
    End Property
End Class
End Namespace
