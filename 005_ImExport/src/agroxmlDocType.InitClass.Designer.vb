Option Strict Off
Option Explicit On

Partial Public Class agroxmlDocType
    Inherits Global.System.Data.DataSet
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        Me.tablePolygon = CType(MyBase.Tables("Polygon"),PolygonDataTable)
        If (initTable = true) Then
            If (Not (Me.tablePolygon) Is Nothing) Then
                Me.tablePolygon.InitVars
            End If
        End If
        Me.tableExterior = CType(MyBase.Tables("Exterior"),ExteriorDataTable)
        If (initTable = true) Then
            If (Not (Me.tableExterior) Is Nothing) Then
                Me.tableExterior.InitVars
            End If
        End If
        Me.tableLinearRing = CType(MyBase.Tables("LinearRing"),LinearRingDataTable)
        If (initTable = true) Then
            If (Not (Me.tableLinearRing) Is Nothing) Then
                Me.tableLinearRing.InitVars
            End If
        End If
        Me.tableCoordinates = CType(MyBase.Tables("Coordinates"),CoordinatesDataTable)
        If (initTable = true) Then
            If (Not (Me.tableCoordinates) Is Nothing) Then
                Me.tableCoordinates.InitVars
            End If
        End If
        Me.tableRecipient = CType(MyBase.Tables("Recipient"),RecipientDataTable)
        If (initTable = true) Then
            If (Not (Me.tableRecipient) Is Nothing) Then
                Me.tableRecipient.InitVars
            End If
        End If
        Me.tableFarm = CType(MyBase.Tables("Farm"),FarmDataTable)
        If (initTable = true) Then
            If (Not (Me.tableFarm) Is Nothing) Then
                Me.tableFarm.InitVars
            End If
        End If
        Me.tableAddress = CType(MyBase.Tables("Address"),AddressDataTable)
        If (initTable = true) Then
            If (Not (Me.tableAddress) Is Nothing) Then
                Me.tableAddress.InitVars
            End If
        End If
        Me.tableField = CType(MyBase.Tables("Field"),FieldDataTable)
        If (initTable = true) Then
            If (Not (Me.tableField) Is Nothing) Then
                Me.tableField.InitVars
            End If
        End If
        Me.tableArea = CType(MyBase.Tables("Area"),AreaDataTable)
        If (initTable = true) Then
            If (Not (Me.tableArea) Is Nothing) Then
                Me.tableArea.InitVars
            End If
        End If
        Me.tableSpatialData = CType(MyBase.Tables("SpatialData"),SpatialDataDataTable)
        If (initTable = true) Then
            If (Not (Me.tableSpatialData) Is Nothing) Then
                Me.tableSpatialData.InitVars
            End If
        End If
        Me.tableHarvestType = CType(MyBase.Tables("HarvestType"),HarvestTypeDataTable)
        If (initTable = true) Then
            If (Not (Me.tableHarvestType) Is Nothing) Then
                Me.tableHarvestType.InitVars
            End If
        End If
        Me.tableRefFieldHarvest = CType(MyBase.Tables("RefFieldHarvest"),RefFieldHarvestDataTable)
        If (initTable = true) Then
            If (Not (Me.tableRefFieldHarvest) Is Nothing) Then
                Me.tableRefFieldHarvest.InitVars
            End If
        End If
        Me.tablePrimaryProduct = CType(MyBase.Tables("PrimaryProduct"),PrimaryProductDataTable)
        If (initTable = true) Then
            If (Not (Me.tablePrimaryProduct) Is Nothing) Then
                Me.tablePrimaryProduct.InitVars
            End If
        End If
        Me.tableHarvestedQuantity = CType(MyBase.Tables("HarvestedQuantity"),HarvestedQuantityDataTable)
        If (initTable = true) Then
            If (Not (Me.tableHarvestedQuantity) Is Nothing) Then
                Me.tableHarvestedQuantity.InitVars
            End If
        End If
        Me.tableYieldQuantity = CType(MyBase.Tables("YieldQuantity"),YieldQuantityDataTable)
        If (initTable = true) Then
            If (Not (Me.tableYieldQuantity) Is Nothing) Then
                Me.tableYieldQuantity.InitVars
            End If
        End If
        Me.tableMoisture = CType(MyBase.Tables("Moisture"),MoistureDataTable)
        If (initTable = true) Then
            If (Not (Me.tableMoisture) Is Nothing) Then
                Me.tableMoisture.InitVars
            End If
        End If
        Me.tableFertilizationType = CType(MyBase.Tables("FertilizationType"),FertilizationTypeDataTable)
        If (initTable = true) Then
            If (Not (Me.tableFertilizationType) Is Nothing) Then
                Me.tableFertilizationType.InitVars
            End If
        End If
        Me.tableRefFieldFertilization = CType(MyBase.Tables("RefFieldFertilization"),RefFieldFertilizationDataTable)
        If (initTable = true) Then
            If (Not (Me.tableRefFieldFertilization) Is Nothing) Then
                Me.tableRefFieldFertilization.InitVars
            End If
        End If
        Me.tableFertilizer = CType(MyBase.Tables("Fertilizer"),FertilizerDataTable)
        If (initTable = true) Then
            If (Not (Me.tableFertilizer) Is Nothing) Then
                Me.tableFertilizer.InitVars
            End If
        End If
        Me.tableAmountApplied = CType(MyBase.Tables("AmountApplied"),AmountAppliedDataTable)
        If (initTable = true) Then
            If (Not (Me.tableAmountApplied) Is Nothing) Then
                Me.tableAmountApplied.InitVars
            End If
        End If
        Me.tableAgentTotal = CType(MyBase.Tables("AgentTotal"),AgentTotalDataTable)
        If (initTable = true) Then
            If (Not (Me.tableAgentTotal) Is Nothing) Then
                Me.tableAgentTotal.InitVars
            End If
        End If
        Me.tableWorkProcess = CType(MyBase.Tables("WorkProcess"),WorkProcessDataTable)
        If (initTable = true) Then
            If (Not (Me.tableWorkProcess) Is Nothing) Then
                Me.tableWorkProcess.InitVars
            End If
        End If
        Me.relationSpatialData_Polygon = Me.Relations("SpatialData_Polygon")
        Me.relationPolygon_Exterior = Me.Relations("Polygon_Exterior")
        Me.relationExterior_LinearRing = Me.Relations("Exterior_LinearRing")
        Me.relationLinearRing_Coordinates = Me.Relations("LinearRing_Coordinates")
        Me.relationFarm_Address = Me.Relations("Farm_Address")
        Me.relationField_Area = Me.Relations("Field_Area")
        Me.relationField_SpatialData = Me.Relations("Field_SpatialData")
        Me.relationWorkProcess_HarvestType = Me.Relations("WorkProcess_HarvestType")
        Me.relationHarvestType_RefFieldHarvest = Me.Relations("HarvestType_RefFieldHarvest")
        Me.relationHarvestType_PrimaryProduct = Me.Relations("HarvestType_PrimaryProduct")
        Me.relationPrimaryProduct_HarvestedQuantity = Me.Relations("PrimaryProduct_HarvestedQuantity")
        Me.relationPrimaryProduct_YieldQuantity = Me.Relations("PrimaryProduct_YieldQuantity")
        Me.relationPrimaryProduct_Moisture = Me.Relations("PrimaryProduct_Moisture")
        Me.relationWorkProcess_FertilizationType = Me.Relations("WorkProcess_FertilizationType")
        Me.relationFertilizationType_RefFieldFertilization = Me.Relations("FertilizationType_RefFieldFertilization")
        Me.relationFertilizationType_Fertilizer = Me.Relations("FertilizationType_Fertilizer")
        Me.relationFertilizationType_AmountApplied = Me.Relations("FertilizationType_AmountApplied")
        Me.relationAmountApplied_AgentTotal = Me.Relations("AmountApplied_AgentTotal")
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Sub InitClass()
        Me.DataSetName = "agroxmlDocType"
        Me.Prefix = ""
        Me.Locale = New Global.System.Globalization.CultureInfo("en-US")
        Me.EnforceConstraints = true
        Me.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
        Me.tablePolygon = New PolygonDataTable()
        MyBase.Tables.Add(Me.tablePolygon)
        Me.tableExterior = New ExteriorDataTable()
        MyBase.Tables.Add(Me.tableExterior)
        Me.tableLinearRing = New LinearRingDataTable()
        MyBase.Tables.Add(Me.tableLinearRing)
        Me.tableCoordinates = New CoordinatesDataTable()
        MyBase.Tables.Add(Me.tableCoordinates)
        Me.tableRecipient = New RecipientDataTable()
        MyBase.Tables.Add(Me.tableRecipient)
        Me.tableFarm = New FarmDataTable()
        MyBase.Tables.Add(Me.tableFarm)
        Me.tableAddress = New AddressDataTable()
        MyBase.Tables.Add(Me.tableAddress)
        Me.tableField = New FieldDataTable()
        MyBase.Tables.Add(Me.tableField)
        Me.tableArea = New AreaDataTable()
        MyBase.Tables.Add(Me.tableArea)
        Me.tableSpatialData = New SpatialDataDataTable()
        MyBase.Tables.Add(Me.tableSpatialData)
        Me.tableHarvestType = New HarvestTypeDataTable()
        MyBase.Tables.Add(Me.tableHarvestType)
        Me.tableRefFieldHarvest = New RefFieldHarvestDataTable()
        MyBase.Tables.Add(Me.tableRefFieldHarvest)
        Me.tablePrimaryProduct = New PrimaryProductDataTable()
        MyBase.Tables.Add(Me.tablePrimaryProduct)
        Me.tableHarvestedQuantity = New HarvestedQuantityDataTable()
        MyBase.Tables.Add(Me.tableHarvestedQuantity)
        Me.tableYieldQuantity = New YieldQuantityDataTable()
        MyBase.Tables.Add(Me.tableYieldQuantity)
        Me.tableMoisture = New MoistureDataTable()
        MyBase.Tables.Add(Me.tableMoisture)
        Me.tableFertilizationType = New FertilizationTypeDataTable()
        MyBase.Tables.Add(Me.tableFertilizationType)
        Me.tableRefFieldFertilization = New RefFieldFertilizationDataTable()
        MyBase.Tables.Add(Me.tableRefFieldFertilization)
        Me.tableFertilizer = New FertilizerDataTable()
        MyBase.Tables.Add(Me.tableFertilizer)
        Me.tableAmountApplied = New AmountAppliedDataTable()
        MyBase.Tables.Add(Me.tableAmountApplied)
        Me.tableAgentTotal = New AgentTotalDataTable()
        MyBase.Tables.Add(Me.tableAgentTotal)
        Me.tableWorkProcess = New WorkProcessDataTable()
        MyBase.Tables.Add(Me.tableWorkProcess)
        Dim fkc As Global.System.Data.ForeignKeyConstraint
        fkc = New Global.System.Data.ForeignKeyConstraint("SpatialData_Polygon", New Global.System.Data.DataColumn() {Me.tableSpatialData.SpatialData_IdColumn}, New Global.System.Data.DataColumn() {Me.tablePolygon.SpatialData_IdColumn})
        Me.tablePolygon.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("Polygon_Exterior", New Global.System.Data.DataColumn() {Me.tablePolygon.Polygon_IdColumn}, New Global.System.Data.DataColumn() {Me.tableExterior.Polygon_IdColumn})
        Me.tableExterior.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("Exterior_LinearRing", New Global.System.Data.DataColumn() {Me.tableExterior.Exterior_IdColumn}, New Global.System.Data.DataColumn() {Me.tableLinearRing.Exterior_IdColumn})
        Me.tableLinearRing.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("LinearRing_Coordinates", New Global.System.Data.DataColumn() {Me.tableLinearRing.LinearRing_IdColumn}, New Global.System.Data.DataColumn() {Me.tableCoordinates.LinearRing_IdColumn})
        Me.tableCoordinates.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("Farm_Address", New Global.System.Data.DataColumn() {Me.tableFarm.Farm_IdColumn}, New Global.System.Data.DataColumn() {Me.tableAddress.Farm_IdColumn})
        Me.tableAddress.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("Field_Area", New Global.System.Data.DataColumn() {Me.tableField.Field_IdColumn}, New Global.System.Data.DataColumn() {Me.tableArea.Field_IdColumn})
        Me.tableArea.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("Field_SpatialData", New Global.System.Data.DataColumn() {Me.tableField.Field_IdColumn}, New Global.System.Data.DataColumn() {Me.tableSpatialData.Field_IdColumn})
        Me.tableSpatialData.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("WorkProcess_HarvestType", New Global.System.Data.DataColumn() {Me.tableWorkProcess.WorkProcess_IdColumn}, New Global.System.Data.DataColumn() {Me.tableHarvestType.WorkProcess_IdColumn})
        Me.tableHarvestType.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("HarvestType_RefFieldHarvest", New Global.System.Data.DataColumn() {Me.tableHarvestType.HarvestType_IdColumn}, New Global.System.Data.DataColumn() {Me.tableRefFieldHarvest.HarvestType_IdColumn})
        Me.tableRefFieldHarvest.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("HarvestType_PrimaryProduct", New Global.System.Data.DataColumn() {Me.tableHarvestType.HarvestType_IdColumn}, New Global.System.Data.DataColumn() {Me.tablePrimaryProduct.HarvestType_IdColumn})
        Me.tablePrimaryProduct.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("PrimaryProduct_HarvestedQuantity", New Global.System.Data.DataColumn() {Me.tablePrimaryProduct.PrimaryProduct_IdColumn}, New Global.System.Data.DataColumn() {Me.tableHarvestedQuantity.PrimaryProduct_IdColumn})
        Me.tableHarvestedQuantity.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("PrimaryProduct_YieldQuantity", New Global.System.Data.DataColumn() {Me.tablePrimaryProduct.PrimaryProduct_IdColumn}, New Global.System.Data.DataColumn() {Me.tableYieldQuantity.PrimaryProduct_IdColumn})
        Me.tableYieldQuantity.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("PrimaryProduct_Moisture", New Global.System.Data.DataColumn() {Me.tablePrimaryProduct.PrimaryProduct_IdColumn}, New Global.System.Data.DataColumn() {Me.tableMoisture.PrimaryProduct_IdColumn})
        Me.tableMoisture.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("WorkProcess_FertilizationType", New Global.System.Data.DataColumn() {Me.tableWorkProcess.WorkProcess_IdColumn}, New Global.System.Data.DataColumn() {Me.tableFertilizationType.WorkProcess_IdColumn})
        Me.tableFertilizationType.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("FertilizationType_RefFieldFertilization", New Global.System.Data.DataColumn() {Me.tableFertilizationType.FertilizationType_IdColumn}, New Global.System.Data.DataColumn() {Me.tableRefFieldFertilization.FertilizationType_IdColumn})
        Me.tableRefFieldFertilization.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("FertilizationType_Fertilizer", New Global.System.Data.DataColumn() {Me.tableFertilizationType.FertilizationType_IdColumn}, New Global.System.Data.DataColumn() {Me.tableFertilizer.FertilizationType_IdColumn})
        Me.tableFertilizer.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("FertilizationType_AmountApplied", New Global.System.Data.DataColumn() {Me.tableFertilizationType.FertilizationType_IdColumn}, New Global.System.Data.DataColumn() {Me.tableAmountApplied.FertilizationType_IdColumn})
        Me.tableAmountApplied.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("AmountApplied_AgentTotal", New Global.System.Data.DataColumn() {Me.tableAmountApplied.AmountApplied_IdColumn}, New Global.System.Data.DataColumn() {Me.tableAgentTotal.AmountApplied_IdColumn})
        Me.tableAgentTotal.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        Me.relationSpatialData_Polygon = New Global.System.Data.DataRelation("SpatialData_Polygon", New Global.System.Data.DataColumn() {Me.tableSpatialData.SpatialData_IdColumn}, New Global.System.Data.DataColumn() {Me.tablePolygon.SpatialData_IdColumn}, false)
        Me.relationSpatialData_Polygon.Nested = true
        Me.Relations.Add(Me.relationSpatialData_Polygon)
        Me.relationPolygon_Exterior = New Global.System.Data.DataRelation("Polygon_Exterior", New Global.System.Data.DataColumn() {Me.tablePolygon.Polygon_IdColumn}, New Global.System.Data.DataColumn() {Me.tableExterior.Polygon_IdColumn}, false)
        Me.relationPolygon_Exterior.Nested = true
        Me.Relations.Add(Me.relationPolygon_Exterior)
        Me.relationExterior_LinearRing = New Global.System.Data.DataRelation("Exterior_LinearRing", New Global.System.Data.DataColumn() {Me.tableExterior.Exterior_IdColumn}, New Global.System.Data.DataColumn() {Me.tableLinearRing.Exterior_IdColumn}, false)
        Me.relationExterior_LinearRing.Nested = true
        Me.Relations.Add(Me.relationExterior_LinearRing)
        Me.relationLinearRing_Coordinates = New Global.System.Data.DataRelation("LinearRing_Coordinates", New Global.System.Data.DataColumn() {Me.tableLinearRing.LinearRing_IdColumn}, New Global.System.Data.DataColumn() {Me.tableCoordinates.LinearRing_IdColumn}, false)
        Me.relationLinearRing_Coordinates.Nested = true
        Me.Relations.Add(Me.relationLinearRing_Coordinates)
        Me.relationFarm_Address = New Global.System.Data.DataRelation("Farm_Address", New Global.System.Data.DataColumn() {Me.tableFarm.Farm_IdColumn}, New Global.System.Data.DataColumn() {Me.tableAddress.Farm_IdColumn}, false)
        Me.relationFarm_Address.Nested = true
        Me.Relations.Add(Me.relationFarm_Address)
        Me.relationField_Area = New Global.System.Data.DataRelation("Field_Area", New Global.System.Data.DataColumn() {Me.tableField.Field_IdColumn}, New Global.System.Data.DataColumn() {Me.tableArea.Field_IdColumn}, false)
        Me.relationField_Area.Nested = true
        Me.Relations.Add(Me.relationField_Area)
        Me.relationField_SpatialData = New Global.System.Data.DataRelation("Field_SpatialData", New Global.System.Data.DataColumn() {Me.tableField.Field_IdColumn}, New Global.System.Data.DataColumn() {Me.tableSpatialData.Field_IdColumn}, false)
        Me.relationField_SpatialData.Nested = true
        Me.Relations.Add(Me.relationField_SpatialData)
        Me.relationWorkProcess_HarvestType = New Global.System.Data.DataRelation("WorkProcess_HarvestType", New Global.System.Data.DataColumn() {Me.tableWorkProcess.WorkProcess_IdColumn}, New Global.System.Data.DataColumn() {Me.tableHarvestType.WorkProcess_IdColumn}, false)
        Me.relationWorkProcess_HarvestType.Nested = true
        Me.Relations.Add(Me.relationWorkProcess_HarvestType)
        Me.relationHarvestType_RefFieldHarvest = New Global.System.Data.DataRelation("HarvestType_RefFieldHarvest", New Global.System.Data.DataColumn() {Me.tableHarvestType.HarvestType_IdColumn}, New Global.System.Data.DataColumn() {Me.tableRefFieldHarvest.HarvestType_IdColumn}, false)
        Me.relationHarvestType_RefFieldHarvest.Nested = true
        Me.Relations.Add(Me.relationHarvestType_RefFieldHarvest)
        Me.relationHarvestType_PrimaryProduct = New Global.System.Data.DataRelation("HarvestType_PrimaryProduct", New Global.System.Data.DataColumn() {Me.tableHarvestType.HarvestType_IdColumn}, New Global.System.Data.DataColumn() {Me.tablePrimaryProduct.HarvestType_IdColumn}, false)
        Me.relationHarvestType_PrimaryProduct.Nested = true
        Me.Relations.Add(Me.relationHarvestType_PrimaryProduct)
        Me.relationPrimaryProduct_HarvestedQuantity = New Global.System.Data.DataRelation("PrimaryProduct_HarvestedQuantity", New Global.System.Data.DataColumn() {Me.tablePrimaryProduct.PrimaryProduct_IdColumn}, New Global.System.Data.DataColumn() {Me.tableHarvestedQuantity.PrimaryProduct_IdColumn}, false)
        Me.relationPrimaryProduct_HarvestedQuantity.Nested = true
        Me.Relations.Add(Me.relationPrimaryProduct_HarvestedQuantity)
        Me.relationPrimaryProduct_YieldQuantity = New Global.System.Data.DataRelation("PrimaryProduct_YieldQuantity", New Global.System.Data.DataColumn() {Me.tablePrimaryProduct.PrimaryProduct_IdColumn}, New Global.System.Data.DataColumn() {Me.tableYieldQuantity.PrimaryProduct_IdColumn}, false)
        Me.relationPrimaryProduct_YieldQuantity.Nested = true
        Me.Relations.Add(Me.relationPrimaryProduct_YieldQuantity)
        Me.relationPrimaryProduct_Moisture = New Global.System.Data.DataRelation("PrimaryProduct_Moisture", New Global.System.Data.DataColumn() {Me.tablePrimaryProduct.PrimaryProduct_IdColumn}, New Global.System.Data.DataColumn() {Me.tableMoisture.PrimaryProduct_IdColumn}, false)
        Me.relationPrimaryProduct_Moisture.Nested = true
        Me.Relations.Add(Me.relationPrimaryProduct_Moisture)
        Me.relationWorkProcess_FertilizationType = New Global.System.Data.DataRelation("WorkProcess_FertilizationType", New Global.System.Data.DataColumn() {Me.tableWorkProcess.WorkProcess_IdColumn}, New Global.System.Data.DataColumn() {Me.tableFertilizationType.WorkProcess_IdColumn}, false)
        Me.relationWorkProcess_FertilizationType.Nested = true
        Me.Relations.Add(Me.relationWorkProcess_FertilizationType)
        Me.relationFertilizationType_RefFieldFertilization = New Global.System.Data.DataRelation("FertilizationType_RefFieldFertilization", New Global.System.Data.DataColumn() {Me.tableFertilizationType.FertilizationType_IdColumn}, New Global.System.Data.DataColumn() {Me.tableRefFieldFertilization.FertilizationType_IdColumn}, false)
        Me.relationFertilizationType_RefFieldFertilization.Nested = true
        Me.Relations.Add(Me.relationFertilizationType_RefFieldFertilization)
        Me.relationFertilizationType_Fertilizer = New Global.System.Data.DataRelation("FertilizationType_Fertilizer", New Global.System.Data.DataColumn() {Me.tableFertilizationType.FertilizationType_IdColumn}, New Global.System.Data.DataColumn() {Me.tableFertilizer.FertilizationType_IdColumn}, false)
        Me.relationFertilizationType_Fertilizer.Nested = true
        Me.Relations.Add(Me.relationFertilizationType_Fertilizer)
        Me.relationFertilizationType_AmountApplied = New Global.System.Data.DataRelation("FertilizationType_AmountApplied", New Global.System.Data.DataColumn() {Me.tableFertilizationType.FertilizationType_IdColumn}, New Global.System.Data.DataColumn() {Me.tableAmountApplied.FertilizationType_IdColumn}, false)
        Me.relationFertilizationType_AmountApplied.Nested = true
        Me.Relations.Add(Me.relationFertilizationType_AmountApplied)
        Me.relationAmountApplied_AgentTotal = New Global.System.Data.DataRelation("AmountApplied_AgentTotal", New Global.System.Data.DataColumn() {Me.tableAmountApplied.AmountApplied_IdColumn}, New Global.System.Data.DataColumn() {Me.tableAgentTotal.AmountApplied_IdColumn}, false)
        Me.relationAmountApplied_AgentTotal.Nested = true
        Me.Relations.Add(Me.relationAmountApplied_AgentTotal)
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializePolygon() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeExterior() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeLinearRing() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeCoordinates() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeRecipient() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeFarm() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeAddress() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeField() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeArea() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeSpatialData() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeHarvestType() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeRefFieldHarvest() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializePrimaryProduct() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeHarvestedQuantity() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeYieldQuantity() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeMoisture() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeFertilizationType() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeRefFieldFertilization() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeFertilizer() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeAmountApplied() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeAgentTotal() As Boolean
        Return false
    End Function
    
End Class
