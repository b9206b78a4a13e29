' Part of the typed DataSet agroxmlDocType, holding two nested tables: Moisture rows, which carry
' a unit attribute and a text value, and FertilizationType rows, each tied by a hidden key column
' to a parent row. Each table keeps private DataColumn fields that InitClass creates and InitVars
' rebinds by column name after cloning or deserialization, so the typed accessors and add methods
' keep reaching the live columns. New rows come from NewRow through NewRowFromBuilder, so casts to
' the typed row class succeed. The base row events are re-raised as typed events after the base
' handling runs. GetTypedTableSchema supplies an XML schema for the Moisture table and registers
' the DataSet schema in the caller's schema set only once.
Option Strict Off
Option Explicit On

Partial Public Class agroxmlDocType
    Inherits Global.System.Data.DataSet
    
    Partial Public Class MoistureDataTable
        Inherits Global.System.Data.TypedTableBase(Of MoistureRow)
        
        ''' <summary>
        ''' Adds a row that is already built, normally one from NewMoistureRow; it takes part in
        ''' constraint checks and change events only from this point.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Sub AddMoistureRow(ByVal row As MoistureRow)
            Me.Rows.Add(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Function AddMoistureRow(ByVal uom As String, ByVal Moisture_Text As String, ByVal parentPrimaryProductRowByPrimaryProduct_Moisture As PrimaryProductRow) As MoistureRow
            Dim rowMoistureRow As MoistureRow = CType(Me.NewRow,MoistureRow)
            ' The order matches the column order set in InitClass: uom, Moisture_Text,
            ' PrimaryProduct_Id; the key slot starts as Nothing so that column keeps its default
            ' when there is no parent.
            Dim columnValuesArray() As Object = New Object() {uom, Moisture_Text, Nothing}
            If (Not (parentPrimaryProductRowByPrimaryProduct_Moisture) Is Nothing) Then
                ' Copies the value of the parent's first column into PrimaryProduct_Id; for
                ' example a parent whose first column holds 5 gives a Moisture row with
                ' PrimaryProduct_Id 5, which is how the nesting between the two tables is
                ' expressed.
                columnValuesArray(2) = parentPrimaryProductRowByPrimaryProduct_Moisture(0)
            End If
            ' The values are set while the row is still detached, so the Add that follows
            ' validates the whole row at once and raises a single add event.
            rowMoistureRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowMoistureRow)
            Return rowMoistureRow
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            ' The base Clone copies the schema into a new instance made through CreateInstance;
            ' the typed fields of that copy still have to be pointed at its own columns.
            Dim cln As MoistureDataTable = CType(MyBase.Clone,MoistureDataTable)
            ' Without this step the column fields of the clone would not refer to the clone's own
            ' columns.
            cln.InitVars
            Return cln
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            ' Lets the base class create copies of the typed class instead of a plain DataTable,
            ' so the cast in Clone succeeds.
            Return New MoistureDataTable()
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub InitVars()
            ' Lookups go by column name, so renaming a column in InitClass without changing it
            ' here leaves the field as Nothing.
            Me.columnuom = MyBase.Columns("uom")
            Me.columnMoisture_Text = MyBase.Columns("Moisture_Text")
            Me.columnPrimaryProduct_Id = MyBase.Columns("PrimaryProduct_Id")
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Private Sub InitClass()
            ' uom is mapped as an XML attribute of the Moisture element.
            Me.columnuom = New Global.System.Data.DataColumn("uom", GetType(String), Nothing, Global.System.Data.MappingType.Attribute)
            MyBase.Columns.Add(Me.columnuom)
            ' SimpleContent makes this value the text of the element itself rather than a child
            ' element.
            Me.columnMoisture_Text = New Global.System.Data.DataColumn("Moisture_Text", GetType(String), Nothing, Global.System.Data.MappingType.SimpleContent)
            MyBase.Columns.Add(Me.columnMoisture_Text)
            ' Hidden keeps the parent key out of the written XML; it only links a Moisture row to
            ' its PrimaryProduct row inside the DataSet.
            Me.columnPrimaryProduct_Id = New Global.System.Data.DataColumn("PrimaryProduct_Id", GetType(Integer), Nothing, Global.System.Data.MappingType.Hidden)
            MyBase.Columns.Add(Me.columnPrimaryProduct_Id)
            ' The empty namespace keeps the uom attribute unqualified, while the element and its
            ' text use the ns4 prefix.
            Me.columnuom.Namespace = ""
            Me.columnMoisture_Text.Prefix = "ns4"
            Me.Prefix = "ns4"
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function NewMoistureRow() As MoistureRow
            ' The cast holds because NewRow builds rows through NewRowFromBuilder; the row stays
            ' detached until it is passed to AddMoistureRow.
            Return CType(Me.NewRow,MoistureRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            ' Called by the base class whenever it needs a new row, which is what makes every row
            ' of this table a MoistureRow.
            Return New MoistureRow(builder)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            ' Tells the base class which row type this table holds.
            Return GetType(MoistureRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            ' The base handling runs first, so typed handlers see the row after the untyped
            ' RowChanged handlers.
            MyBase.OnRowChanged(e)
            ' Wraps the row and its action in a typed argument so handlers need no cast.
            RaiseEvent MoistureRowChanged(Me, New MoistureRowChangeEvent(CType(e.Row,MoistureRow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            ' Raised before the change is committed.
            MyBase.OnRowChanging(e)
            RaiseEvent MoistureRowChanging(Me, New MoistureRowChangeEvent(CType(e.Row,MoistureRow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent MoistureRowDeleted(Me, New MoistureRowChangeEvent(CType(e.Row,MoistureRow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent MoistureRowDeleting(Me, New MoistureRowChangeEvent(CType(e.Row,MoistureRow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub RemoveMoistureRow(ByVal row As MoistureRow)
            ' Remove takes the row out of the collection instead of marking it Deleted, so no
            ' Deleted row stays behind for a later update.
            Me.Rows.Remove(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            ' The returned complex type allows any number of XSD schema elements and exactly one
            ' diffgram element, and it carries two fixed attributes naming the DataSet namespace
            ' and this table type.
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
            Dim ds As agroxmlDocType = New agroxmlDocType()
            Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            ' MinOccurs 0 with MaxOccurs at Decimal.MaxValue lets the schema part be absent or
            ' repeated without limit.
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            ' MaxOccurs is left at its default, so exactly one diffgram element is expected.
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "MoistureDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            ' The schema of a fresh agroxmlDocType is what is compared and registered in the set
            ' below.
            Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            ' If no schema with this target namespace is present yet, the comparison is skipped
            ' and the schema is added directly.
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Try 
                    Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                    ' The DataSet schema is written once; each candidate is written into s2, which
                    ' is emptied first so old bytes do not remain.
                    dsSchema.Write(s1)
                    Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                        s2.SetLength(0)
                        schema.Write(s2)
                        ' Schemas of different length cannot match, so only equal lengths go on to
                        ' the byte comparison.
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0
                            
                            ' Stops at the first differing byte; for two 300-byte streams that
                            ' differ at byte 120, the loop ends with s1.Position 121, which is
                            ' short of the length, so the schema counts as different.
                            Do While ((s1.Position <> s1.Length)  _
                                        AndAlso (s1.ReadByte = s2.ReadByte))
                                
                                
                            Loop
                            ' Reaching the end of s1 means every byte matched, so an identical
                            ' schema is already registered and adding it again is avoided.
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If
                        
                    Loop
                Finally
                    ' Runs on every exit, including the early Return inside the loop, so neither
                    ' stream is left open.
                    If (Not (s1) Is Nothing) Then
                        s1.Close
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close
                    End If
                End Try
            End If
            ' Reached when no identical schema was found under this namespace, including when
            ' other schemas already use it.
            xs.Add(dsSchema)
            Return type
        End Function
    End Class
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable(),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Partial Public Class FertilizationTypeDataTable
        Inherits Global.System.Data.TypedTableBase(Of FertilizationTypeRow)
        
        ''' <summary>
        ''' Bound by column name in InitVars and exposed through FertilizationType_IdColumn.
        ''' </summary>
        Private columnFertilizationType_Id As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' Holds the key that links a row to its parent WorkProcess row; filled from the parent in
        ''' AddFertilizationTypeRow.
        ''' </summary>
        Private columnWorkProcess_Id As Global.System.Data.DataColumn
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New()
            MyBase.New
            ' The table name is set before InitClass so the columns are built on a table that
            ' already carries its final name.
            Me.TableName = "FertilizationType"
            ' BeginInit and EndInit bracket the column setup so that setup runs as one
            ' initialization step.
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        ''' <summary>
        ''' Copies table-level settings from another table before any columns exist; the table must
        ''' belong to a DataSet, since its settings are compared with that DataSet's.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New
            Me.TableName = table.TableName
            ' Each setting is copied only where the source table differs from its DataSet, so
            ' otherwise the copy keeps the value it would take from its own DataSet.
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            ' The base class rebuilds the columns and rows from the serialized data, and InitVars
            ' then binds the typed fields to them.
            MyBase.New(info, context)
            Me.InitVars
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property FertilizationType_IdColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnFertilizationType_Id
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property WorkProcess_IdColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnWorkProcess_Id
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                ' Rows.Count still includes rows marked Deleted until their changes are accepted.
                Return Me.Rows.Count
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As FertilizationTypeRow
            Get
                ' An index outside 0 to Count minus 1 makes Rows throw before the cast.
                Return CType(Me.Rows(index),FertilizationTypeRow)
            End Get
        End Property
        
        ''' <summary>
        ''' Event handlers receive the row already typed as FertilizationTypeRow.
        ''' </summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event FertilizationTypeRowChanging As FertilizationTypeRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event FertilizationTypeRowChanged As FertilizationTypeRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event FertilizationTypeRowDeleting As FertilizationTypeRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event FertilizationTypeRowDeleted As FertilizationTypeRowChangeEventHandler
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Sub AddFertilizationTypeRow(ByVal row As FertilizationTypeRow)
            Me.Rows.Add(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Function AddFertilizationTypeRow(ByVal parentWorkProcessRowByWorkProcess_FertilizationType As WorkProcessRow) As FertilizationTypeRow
            Dim rowFertilizationTypeRow As FertilizationTypeRow = CType(Me.NewRow,FertilizationTypeRow)
            ' Both slots start as Nothing, so FertilizationType_Id keeps its column default and
            ' WorkProcess_Id stays empty when no parent is given.
            Dim columnValuesArray() As Object = New Object() {Nothing, Nothing}
            If (Not (parentWorkProcessRowByWorkProcess_FertilizationType) Is Nothing) Then
                ' Takes the parent's third column as the link; a WorkProcess row whose third
                ' column holds 7 gives a new row with values Nothing and 7.
                columnValuesArray(1) = parentWorkProcessRowByWorkProcess_FertilizationType(2)
            End If
            rowFertilizationTypeRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowFertilizationTypeRow)
            Return rowFertilizationTypeRow
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            ' Same sequence as in MoistureDataTable.Clone: the base copies the schema, then
            ' InitVars rebinds the typed fields of the copy.
            Dim cln As FertilizationTypeDataTable = CType(MyBase.Clone,FertilizationTypeDataTable)
            cln.InitVars
            Return cln
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            ' Lets the base class create typed copies, so the cast in Clone holds.
            Return New FertilizationTypeDataTable()
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub InitVars()
            ' A name that is not found leaves the field as Nothing, and the matching column
            ' property then returns Nothing.
            Me.columnFertilizationType_Id = MyBase.Columns("FertilizationType_Id")
            Me.columnWorkProcess_Id = MyBase.Columns("WorkProcess_Id")
        End Sub
        
    End Class
    
End Class
