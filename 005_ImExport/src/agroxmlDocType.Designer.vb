'''<summary>
'''Represents a strongly typed in-memory cache of data.
'''</summary>
<Global.System.Serializable(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.ComponentModel.ToolboxItem(true),  _
 Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema"),  _
 Global.System.Xml.Serialization.XmlRootAttribute("agroxmlDocType"),  _
 Global.System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")>  _
Partial Public Class agroxmlDocType
    Inherits Global.System.Data.DataSet
    
    Private tablePolygon As PolygonDataTable
    
    Private tableExterior As ExteriorDataTable
    
    Private tableLinearRing As LinearRingDataTable
    
    Private tableCoordinates As CoordinatesDataTable
    
    Private tableRecipient As RecipientDataTable
    
    Private tableFarm As FarmDataTable
    
    Private tableAddress As AddressDataTable
    
    Private tableField As FieldDataTable
    
    Private tableArea As AreaDataTable
    
    Private tableSpatialData As SpatialDataDataTable
    
    Private tableHarvestType As HarvestTypeDataTable
    
    Private tableRefFieldHarvest As RefFieldHarvestDataTable
    
    Private tablePrimaryProduct As PrimaryProductDataTable
    
    Private tableHarvestedQuantity As HarvestedQuantityDataTable
    
    Private tableYieldQuantity As YieldQuantityDataTable
    
    Private tableMoisture As MoistureDataTable
    
    Private tableFertilizationType As FertilizationTypeDataTable
    
    Private tableRefFieldFertilization As RefFieldFertilizationDataTable
    
    Private tableFertilizer As FertilizerDataTable
    
    Private tableAmountApplied As AmountAppliedDataTable
    
    Private tableAgentTotal As AgentTotalDataTable
    
    Private tableWorkProcess As WorkProcessDataTable
    
    Private relationSpatialData_Polygon As Global.System.Data.DataRelation
    
    Private relationPolygon_Exterior As Global.System.Data.DataRelation
    
    Private relationExterior_LinearRing As Global.System.Data.DataRelation
    
    Private relationLinearRing_Coordinates As Global.System.Data.DataRelation
    
    Private relationFarm_Address As Global.System.Data.DataRelation
    
    Private relationField_Area As Global.System.Data.DataRelation
    
    Private relationField_SpatialData As Global.System.Data.DataRelation
    
    Private relationWorkProcess_HarvestType As Global.System.Data.DataRelation
    
    Private relationHarvestType_RefFieldHarvest As Global.System.Data.DataRelation
    
    Private relationHarvestType_PrimaryProduct As Global.System.Data.DataRelation
    
    Private relationPrimaryProduct_HarvestedQuantity As Global.System.Data.DataRelation
    
    Private relationPrimaryProduct_YieldQuantity As Global.System.Data.DataRelation
    
    Private relationPrimaryProduct_Moisture As Global.System.Data.DataRelation
    
    Private relationWorkProcess_FertilizationType As Global.System.Data.DataRelation
    
    Private relationFertilizationType_RefFieldFertilization As Global.System.Data.DataRelation
    
    Private relationFertilizationType_Fertilizer As Global.System.Data.DataRelation
    
    Private relationFertilizationType_AmountApplied As Global.System.Data.DataRelation
    
    Private relationAmountApplied_AgentTotal As Global.System.Data.DataRelation
    
    Private _schemaSerializationMode As Global.System.Data.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Sub New()
        MyBase.New
        Me.BeginInit
        Me.InitClass
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context, false)
        If (Me.IsBinarySerialized(info, context) = true) Then
            Me.InitVars(false)
            Dim schemaChangedHandler1 As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)),String)
        If (Me.DetermineSchemaSerializationMode(info, context) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("Polygon")) Is Nothing) Then
                MyBase.Tables.Add(New PolygonDataTable(ds.Tables("Polygon")))
            End If
            If (Not (ds.Tables("Exterior")) Is Nothing) Then
                MyBase.Tables.Add(New ExteriorDataTable(ds.Tables("Exterior")))
            End If
            If (Not (ds.Tables("LinearRing")) Is Nothing) Then
                MyBase.Tables.Add(New LinearRingDataTable(ds.Tables("LinearRing")))
            End If
            If (Not (ds.Tables("Coordinates")) Is Nothing) Then
                MyBase.Tables.Add(New CoordinatesDataTable(ds.Tables("Coordinates")))
            End If
            If (Not (ds.Tables("Recipient")) Is Nothing) Then
                MyBase.Tables.Add(New RecipientDataTable(ds.Tables("Recipient")))
            End If
            If (Not (ds.Tables("Farm")) Is Nothing) Then
                MyBase.Tables.Add(New FarmDataTable(ds.Tables("Farm")))
            End If
            If (Not (ds.Tables("Address")) Is Nothing) Then
                MyBase.Tables.Add(New AddressDataTable(ds.Tables("Address")))
            End If
            If (Not (ds.Tables("Field")) Is Nothing) Then
                MyBase.Tables.Add(New FieldDataTable(ds.Tables("Field")))
            End If
            If (Not (ds.Tables("Area")) Is Nothing) Then
                MyBase.Tables.Add(New AreaDataTable(ds.Tables("Area")))
            End If
            If (Not (ds.Tables("SpatialData")) Is Nothing) Then
                MyBase.Tables.Add(New SpatialDataDataTable(ds.Tables("SpatialData")))
            End If
            If (Not (ds.Tables("HarvestType")) Is Nothing) Then
                MyBase.Tables.Add(New HarvestTypeDataTable(ds.Tables("HarvestType")))
            End If
            If (Not (ds.Tables("RefFieldHarvest")) Is Nothing) Then
                MyBase.Tables.Add(New RefFieldHarvestDataTable(ds.Tables("RefFieldHarvest")))
            End If
            If (Not (ds.Tables("PrimaryProduct")) Is Nothing) Then
                MyBase.Tables.Add(New PrimaryProductDataTable(ds.Tables("PrimaryProduct")))
            End If
            If (Not (ds.Tables("HarvestedQuantity")) Is Nothing) Then
                MyBase.Tables.Add(New HarvestedQuantityDataTable(ds.Tables("HarvestedQuantity")))
            End If
            If (Not (ds.Tables("YieldQuantity")) Is Nothing) Then
                MyBase.Tables.Add(New YieldQuantityDataTable(ds.Tables("YieldQuantity")))
            End If
            If (Not (ds.Tables("Moisture")) Is Nothing) Then
                MyBase.Tables.Add(New MoistureDataTable(ds.Tables("Moisture")))
            End If
            If (Not (ds.Tables("FertilizationType")) Is Nothing) Then
                MyBase.Tables.Add(New FertilizationTypeDataTable(ds.Tables("FertilizationType")))
            End If
            If (Not (ds.Tables("RefFieldFertilization")) Is Nothing) Then
                MyBase.Tables.Add(New RefFieldFertilizationDataTable(ds.Tables("RefFieldFertilization")))
            End If
            If (Not (ds.Tables("Fertilizer")) Is Nothing) Then
                MyBase.Tables.Add(New FertilizerDataTable(ds.Tables("Fertilizer")))
            End If
            If (Not (ds.Tables("AmountApplied")) Is Nothing) Then
                MyBase.Tables.Add(New AmountAppliedDataTable(ds.Tables("AmountApplied")))
            End If
            If (Not (ds.Tables("AgentTotal")) Is Nothing) Then
                MyBase.Tables.Add(New AgentTotalDataTable(ds.Tables("AgentTotal")))
            End If
            If (Not (ds.Tables("WorkProcess")) Is Nothing) Then
                MyBase.Tables.Add(New WorkProcessDataTable(ds.Tables("WorkProcess")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            Me.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
        End If
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Polygon() As PolygonDataTable
        Get
            Return Me.tablePolygon
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Exterior() As ExteriorDataTable
        Get
            Return Me.tableExterior
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property LinearRing() As LinearRingDataTable
        Get
            Return Me.tableLinearRing
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Coordinates() As CoordinatesDataTable
        Get
            Return Me.tableCoordinates
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Recipient() As RecipientDataTable
        Get
            Return Me.tableRecipient
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Farm() As FarmDataTable
        Get
            Return Me.tableFarm
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Address() As AddressDataTable
        Get
            Return Me.tableAddress
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Field() As FieldDataTable
        Get
            Return Me.tableField
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Area() As AreaDataTable
        Get
            Return Me.tableArea
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property SpatialData() As SpatialDataDataTable
        Get
            Return Me.tableSpatialData
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property HarvestType() As HarvestTypeDataTable
        Get
            Return Me.tableHarvestType
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property RefFieldHarvest() As RefFieldHarvestDataTable
        Get
            Return Me.tableRefFieldHarvest
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property PrimaryProduct() As PrimaryProductDataTable
        Get
            Return Me.tablePrimaryProduct
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property HarvestedQuantity() As HarvestedQuantityDataTable
        Get
            Return Me.tableHarvestedQuantity
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property YieldQuantity() As YieldQuantityDataTable
        Get
            Return Me.tableYieldQuantity
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Moisture() As MoistureDataTable
        Get
            Return Me.tableMoisture
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property FertilizationType() As FertilizationTypeDataTable
        Get
            Return Me.tableFertilizationType
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property RefFieldFertilization() As RefFieldFertilizationDataTable
        Get
            Return Me.tableRefFieldFertilization
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Fertilizer() As FertilizerDataTable
        Get
            Return Me.tableFertilizer
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property AmountApplied() As AmountAppliedDataTable
        Get
            Return Me.tableAmountApplied
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property AgentTotal() As AgentTotalDataTable
        Get
            Return Me.tableAgentTotal
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property WorkProcess() As WorkProcessDataTable
        Get
            Return Me.tableWorkProcess
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.BrowsableAttribute(true),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Visible)>  _
    Public Overrides Property SchemaSerializationMode() As Global.System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set
            Me._schemaSerializationMode = value
        End Set
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Tables() As Global.System.Data.DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Relations() As Global.System.Data.DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit
        Me.InitClass
        Me.EndInit
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Overrides Function Clone() As Global.System.Data.DataSet
        Dim cln As agroxmlDocType = CType(MyBase.Clone,agroxmlDocType)
        cln.InitVars
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As Global.System.Xml.XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Me.Reset
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("Polygon")) Is Nothing) Then
                MyBase.Tables.Add(New PolygonDataTable(ds.Tables("Polygon")))
            End If
            If (Not (ds.Tables("Exterior")) Is Nothing) Then
                MyBase.Tables.Add(New ExteriorDataTable(ds.Tables("Exterior")))
            End If
            If (Not (ds.Tables("LinearRing")) Is Nothing) Then
                MyBase.Tables.Add(New LinearRingDataTable(ds.Tables("LinearRing")))
            End If
            If (Not (ds.Tables("Coordinates")) Is Nothing) Then
                MyBase.Tables.Add(New CoordinatesDataTable(ds.Tables("Coordinates")))
            End If
            If (Not (ds.Tables("Recipient")) Is Nothing) Then
                MyBase.Tables.Add(New RecipientDataTable(ds.Tables("Recipient")))
            End If
            If (Not (ds.Tables("Farm")) Is Nothing) Then
                MyBase.Tables.Add(New FarmDataTable(ds.Tables("Farm")))
            End If
            If (Not (ds.Tables("Address")) Is Nothing) Then
                MyBase.Tables.Add(New AddressDataTable(ds.Tables("Address")))
            End If
            If (Not (ds.Tables("Field")) Is Nothing) Then
                MyBase.Tables.Add(New FieldDataTable(ds.Tables("Field")))
            End If
            If (Not (ds.Tables("Area")) Is Nothing) Then
                MyBase.Tables.Add(New AreaDataTable(ds.Tables("Area")))
            End If
            If (Not (ds.Tables("SpatialData")) Is Nothing) Then
                MyBase.Tables.Add(New SpatialDataDataTable(ds.Tables("SpatialData")))
            End If
            If (Not (ds.Tables("HarvestType")) Is Nothing) Then
                MyBase.Tables.Add(New HarvestTypeDataTable(ds.Tables("HarvestType")))
            End If
            If (Not (ds.Tables("RefFieldHarvest")) Is Nothing) Then
                MyBase.Tables.Add(New RefFieldHarvestDataTable(ds.Tables("RefFieldHarvest")))
            End If
            If (Not (ds.Tables("PrimaryProduct")) Is Nothing) Then
                MyBase.Tables.Add(New PrimaryProductDataTable(ds.Tables("PrimaryProduct")))
            End If
            If (Not (ds.Tables("HarvestedQuantity")) Is Nothing) Then
                MyBase.Tables.Add(New HarvestedQuantityDataTable(ds.Tables("HarvestedQuantity")))
            End If
            If (Not (ds.Tables("YieldQuantity")) Is Nothing) Then
                MyBase.Tables.Add(New YieldQuantityDataTable(ds.Tables("YieldQuantity")))
            End If
            If (Not (ds.Tables("Moisture")) Is Nothing) Then
                MyBase.Tables.Add(New MoistureDataTable(ds.Tables("Moisture")))
            End If
            If (Not (ds.Tables("FertilizationType")) Is Nothing) Then
                MyBase.Tables.Add(New FertilizationTypeDataTable(ds.Tables("FertilizationType")))
            End If
            If (Not (ds.Tables("RefFieldFertilization")) Is Nothing) Then
                MyBase.Tables.Add(New RefFieldFertilizationDataTable(ds.Tables("RefFieldFertilization")))
            End If
            If (Not (ds.Tables("Fertilizer")) Is Nothing) Then
                MyBase.Tables.Add(New FertilizerDataTable(ds.Tables("Fertilizer")))
            End If
            If (Not (ds.Tables("AmountApplied")) Is Nothing) Then
                MyBase.Tables.Add(New AmountAppliedDataTable(ds.Tables("AmountApplied")))
            End If
            If (Not (ds.Tables("AgentTotal")) Is Nothing) Then
                MyBase.Tables.Add(New AgentTotalDataTable(ds.Tables("AgentTotal")))
            End If
            If (Not (ds.Tables("WorkProcess")) Is Nothing) Then
                MyBase.Tables.Add(New WorkProcessDataTable(ds.Tables("WorkProcess")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            Me.ReadXml(reader)
            Me.InitVars
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Function GetSchemaSerializable() As Global.System.Xml.Schema.XmlSchema
        Dim stream As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
        Me.WriteXmlSchema(New Global.System.Xml.XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return Global.System.Xml.Schema.XmlSchema.Read(New Global.System.Xml.XmlTextReader(stream), Nothing)
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Friend Overloads Sub InitVars()
        Me.InitVars(true)
    End Sub
    
End Class
