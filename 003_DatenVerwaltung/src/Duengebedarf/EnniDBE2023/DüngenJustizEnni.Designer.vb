Option Strict Off
Namespace Duengebedarf.EnniDBE2023

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(TypeName:="n170-betriebsdaten")>  _
Partial Public Class n170betriebsdaten
    
    Private hofeigenebiogasanlageField As Boolean
    
    Private hofeigenebiogasanlageFieldSpecified As Boolean
    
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
            Me.hofeigenebiogasanlageFieldSpecified = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(TypeName:="n-170-organische-duenger-abgabe")>  _
Partial Public Class n170organischeduengerabgabe
    
    Private duengerField As n170duenger
    
    Private lieferscheinbezeichnungField As String
    
    Private lieferdatumField As Date
    
    Private beteiligterbetriebField As String
    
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

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(TypeName:="n-170-duenger")>  _
Partial Public Class n170duenger
    
    Private duengerbezeichnungField As String
    
    Private naehrstofftraegerartField As naehrstofftraegerart
    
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

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(TypeName:="n-170-organische-duenger-aufnahme")>  _
Partial Public Class n170organischeduengeraufnahme
    
    Private duengerField As n170duenger
    
    Private lieferscheinbezeichnungField As String
    
    Private lieferdatumField As Date
    
    Private beteiligterbetriebField As String
    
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

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(TypeName:="n-170-stallbilanz")>  _
Partial Public Class n170stallbilanz
    
    Private tierbezeichnungField As String
    
    Private anzahltiereField As String
    
    Private stallbezeichnungField As String
    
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

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(TypeName:="n-170-tierhaltung")>  _
Partial Public Class n170tierhaltung
    
    Private tierbezeichnungField As String
    
    Private anzahltiereField As String
    
    Private weidefaktorField As Decimal
    
    Private weidefaktorFieldSpecified As Boolean
    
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

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(TypeName:="n-170-flaechen")>  _
Partial Public Class n170flaechen
    
    Private flaecheackerbauField As Decimal
    
    Private flaecheackerbauFieldSpecified As Boolean
    
    Private flaechegruenlandField As Decimal
    
    Private flaechegruenlandFieldSpecified As Boolean
    
    Private flaechegartenbauField As Decimal
    
    Private flaechegartenbauFieldSpecified As Boolean
    
    Private flaechekamitberuecksichtigungfuern170Field As Decimal
    
    Private flaechekamitberuecksichtigungfuern170FieldSpecified As Boolean
    
    Private flaechensummen170Field As Decimal
    
    Private flaechensummen170FieldSpecified As Boolean
    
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

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(TypeName:="n-170-begrenzung")>  _
Partial Public Class n170begrenzung
    
    Private flaechenField As n170flaechen
    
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
    
    <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
     System.Xml.Serialization.XmlArrayItemAttribute("tierhaltung", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
    Public Property tierhaltungen() As n170tierhaltung()
        Get
            Return Me.tierhaltungenField
        End Get
        Set
            Me.tierhaltungenField = value
        End Set
    End Property
    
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
