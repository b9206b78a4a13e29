' Defines, inside the agroxmlDocType DataSet, two strongly typed DataTable classes: one whose rows
' are keyed by an auto-incrementing integer column, and one holding a string attribute plus an
' integer column that receives a value from a row of the first table. Each table builds its
' columns in InitClass and creates rows of its own row type through NewRowFromBuilder. It turns
' the base DataTable change and delete notifications into typed events. The second table also
' rebinds its column fields by name in InitVars after cloning or deserialization.
' GetTypedTableSchema supplies the XML schema type used when a table is serialized on its own, and
' adds the DataSet's schema to the given schema set unless its comparison finds a copy already
' there.
Option Strict Off
Option Explicit On

Imports System

Partial Public Class agroxmlDocType
    Inherits Global.System.Data.DataSet
    
    Partial Public Class FertilizationTypeDataTable
        Inherits Global.System.Data.TypedTableBase(Of FertilizationTypeRow)
        
        ''' <summary>
        ''' Creates the two columns and the key constraint; it must run before any row exists,
        ''' because rows read their values through the column fields set here. Both columns use
        ''' MappingType.Hidden, so neither is written as an XML element or attribute when the
        ''' DataSet is serialized.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Private Sub InitClass()
            Me.columnFertilizationType_Id = New Global.System.Data.DataColumn("FertilizationType_Id", GetType(Integer), Nothing, Global.System.Data.MappingType.Hidden)
            MyBase.Columns.Add(Me.columnFertilizationType_Id)
            Me.columnWorkProcess_Id = New Global.System.Data.DataColumn("WorkProcess_Id", GetType(Integer), Nothing, Global.System.Data.MappingType.Hidden)
            MyBase.Columns.Add(Me.columnWorkProcess_Id)
            ' Passing True as isPrimaryKey makes FertilizationType_Id the table's primary key, so
            ' Rows.Find can locate a row by it, and adding a second row with an existing id throws
            ' a ConstraintException.
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint1", New Global.System.Data.DataColumn() {Me.columnFertilizationType_Id}, true))
            ' AutoIncrement assigns the id as each new row is created, starting at
            ' AutoIncrementSeed (0 by default) and stepping by AutoIncrementStep (1 by default).
            ' Rows created in order therefore get 0, 1, 2, … unless a caller sets the value
            ' itself.
            Me.columnFertilizationType_Id.AutoIncrement = true
            Me.columnFertilizationType_Id.AllowDBNull = false
            Me.columnFertilizationType_Id.Unique = true
            ' The prefix is used when the column and the table are written as XML; setting both
            ' keeps the table element and its column under the same prefix.
            Me.columnFertilizationType_Id.Prefix = "ns4"
            Me.Prefix = "ns4"
        End Sub
        
        ''' <summary>
        ''' The returned row is detached: it already has its auto-increment id but is not in Rows
        ''' until it is added.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function NewFertilizationTypeRow() As FertilizationTypeRow
            Return CType(Me.NewRow,FertilizationTypeRow)
        End Function
        
        ''' <summary>
        ''' The base NewRow calls this, which is why the cast in NewFertilizationTypeRow always
        ''' yields a FertilizationTypeRow.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New FertilizationTypeRow(builder)
        End Function
        
        ''' <summary>
        ''' Tells the base class which row type to use when it builds typed row arrays.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(FertilizationTypeRow)
        End Function
        
        ''' <summary>
        ''' Runs the base handling first, then raises the typed event; e.Action says whether the row
        ''' was added, changed, committed or rolled back.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            ' The field ending in Event is the delegate Visual Basic creates behind the event;
            ' testing it skips building event arguments when no handler is attached.
            If (Not (Me.FertilizationTypeRowChangedEvent) Is Nothing) Then
                RaiseEvent FertilizationTypeRowChanged(Me, New FertilizationTypeRowChangeEvent(CType(e.Row,FertilizationTypeRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Fires before the change is applied; an exception thrown by a handler cancels the change.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.FertilizationTypeRowChangingEvent) Is Nothing) Then
                RaiseEvent FertilizationTypeRowChanging(Me, New FertilizationTypeRowChangeEvent(CType(e.Row,FertilizationTypeRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Fires after a row has been marked deleted; the row is still in Rows with RowState
        ''' Deleted.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.FertilizationTypeRowDeletedEvent) Is Nothing) Then
                RaiseEvent FertilizationTypeRowDeleted(Me, New FertilizationTypeRowChangeEvent(CType(e.Row,FertilizationTypeRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Fires before deletion, so handlers can still read the row's current values.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.FertilizationTypeRowDeletingEvent) Is Nothing) Then
                RaiseEvent FertilizationTypeRowDeleting(Me, New FertilizationTypeRowChangeEvent(CType(e.Row,FertilizationTypeRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Rows.Remove acts like Delete followed by AcceptChanges, so no Deleted row is left behind
        ''' for a later update to act on.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub RemoveFertilizationTypeRow(ByVal row As FertilizationTypeRow)
            Me.Rows.Remove(row)
        End Sub
        
        ''' <summary>
        ''' Builds the schema type for this table when it is serialized alone: an open sequence of
        ''' lax wildcards plus two fixed attributes naming the DataSet namespace and the table
        ''' class.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence
            Dim ds As agroxmlDocType = New agroxmlDocType
            ' The first wildcard allows any number of XML Schema elements, including none, so an
            ' inline schema may come before the data.
            Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            ' The second wildcard requires exactly one diffgram element, since MaxOccurs keeps its
            ' default of 1, and this is where rows travel.
            Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            ' Both attributes use fixed values, so a reader can check which DataSet namespace and
            ' which typed table class the XML belongs to.
            Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "FertilizationTypeDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            ' The whole DataSet schema is produced, not just this table's part, so every table
            ' shares the same registration step below.
            Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            ' A comparison is needed only when the set already holds schemas for this target
            ' namespace; otherwise the schema is added directly.
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream
                Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream
                Try 
                    Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                    ' The DataSet schema is written once into s1. Each candidate is rewritten into
                    ' s2 after SetLength(0) empties the buffer, so one stream serves every
                    ' comparison.
                    dsSchema.Write(s1)
                    Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                        s2.SetLength(0)
                        schema.Write(s2)
                        ' Schemas of different byte length are skipped without a byte-by-byte
                        ' comparison.
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0
                            
                            ' Each test reads one byte from each stream and advances both,
                            ' stopping at the first unequal pair or when s1 has been read to its
                            ' end.
                            Do While ((s1.Position <> s1.Length)  _
                                        AndAlso (s1.ReadByte = s2.ReadByte))
                                
                                
                            Loop
                            ' Reaching the end of s1 counts as a match: the existing schema is
                            ' kept and dsSchema is not added, so the set does not receive the
                            ' DataSet schema a second time.
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If
                        
                    Loop
                Finally
                    ' The Finally block closes both streams on every exit: after the early Return
                    ' inside the loop, when the loop finishes, or when a Write throws.
                    If (Not (s1) Is Nothing) Then
                        s1.Close
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close
                    End If
                End Try
            End If
            ' Reached when the namespace was absent or no candidate matched; the DataSet schema
            ' joins the set before the type is returned.
            xs.Add(dsSchema)
            Return type
        End Function
    End Class
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable(),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Partial Public Class RefFieldFertilizationDataTable
        Inherits Global.System.Data.TypedTableBase(Of RefFieldFertilizationRow)
        
        ''' <summary>
        ''' Cached reference to the idref column, set by InitClass on construction and by InitVars
        ''' after cloning or deserialization; typed row accessors rely on it being non-null.
        ''' </summary>
        Private columnidref As Global.System.Data.DataColumn
        
        Private columnFertilizationType_Id As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' TableName is set before InitClass, and BeginInit/EndInit surround the column setup so
        ''' the table treats it as a single initialization.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "RefFieldFertilization"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        ''' <summary>
        ''' Copies table-level settings from an existing table without creating columns.
        ''' CaseSensitive, Locale and Namespace are copied only when they differ from the owning
        ''' DataSet's, so otherwise they keep following the DataSet. Locales are compared by their
        ''' culture names.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New
            Me.TableName = table.TableName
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
        
        ''' <summary>
        ''' The base constructor restores columns and rows from the serialized data; InitVars then
        ''' points the column fields at the restored columns, since InitClass does not run on this
        ''' path.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property idrefColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnidref
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property FertilizationType_IdColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnFertilizationType_Id
            End Get
        End Property
        
        ''' <summary>
        ''' Mirrors Rows.Count, so it includes rows in the Deleted state; Browsable(False) hides it
        ''' from designer property grids.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        
        ''' <summary>
        ''' Casts the row at the given position; an index outside 0 to Count - 1 throws an
        ''' IndexOutOfRangeException from the row collection.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As RefFieldFertilizationRow
            Get
                Return CType(Me.Rows(index),RefFieldFertilizationRow)
            End Get
        End Property
        
        ''' <summary>
        ''' The four typed events carry the row already cast to RefFieldFertilizationRow along with
        ''' the base action.
        ''' </summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event RefFieldFertilizationRowChanging As RefFieldFertilizationRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event RefFieldFertilizationRowChanged As RefFieldFertilizationRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event RefFieldFertilizationRowDeleting As RefFieldFertilizationRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event RefFieldFertilizationRowDeleted As RefFieldFertilizationRowChangeEventHandler
        
        ''' <summary>
        ''' The row should come from NewRefFieldFertilizationRow on this table; a row that already
        ''' belongs to another table is rejected by Rows.Add with an ArgumentException.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Sub AddRefFieldFertilizationRow(ByVal row As RefFieldFertilizationRow)
            Me.Rows.Add(row)
        End Sub
        
        ''' <summary>
        ''' Creates, fills and adds a row in one call. The value array follows the column order set
        ''' in InitClass: idref first, then FertilizationType_Id.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Function AddRefFieldFertilizationRow(ByVal idref As String, ByVal parentFertilizationTypeRowByFertilizationType_RefFieldFertilization As FertilizationTypeRow) As RefFieldFertilizationRow
            Dim rowRefFieldFertilizationRow As RefFieldFertilizationRow = CType(Me.NewRow,RefFieldFertilizationRow)
            Dim columnValuesArray() As Object = New Object() {idref, Nothing}
            ' With no parent, the link slot stays Nothing, and assigning the array stores DBNull
            ' in FertilizationType_Id.
            If (Not (parentFertilizationTypeRowByFertilizationType_RefFieldFertilization) Is Nothing) Then
                ' Item 0 of the parent is its first column, FertilizationType_Id in that table's
                ' InitClass; for a parent whose id is 3 and idref "a", the row becomes {"a", 3}.
                columnValuesArray(1) = parentFertilizationTypeRowByFertilizationType_RefFieldFertilization(0)
            End If
            ' Setting ItemArray fills every column at once; a value that cannot be converted to
            ' the column's type throws an ArgumentException before the row is added.
            rowRefFieldFertilizationRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowRefFieldFertilizationRow)
            Return rowRefFieldFertilizationRow
        End Function
        
        ''' <summary>
        ''' After the base Clone copies the structure, InitVars points the clone's column fields at
        ''' the columns the clone holds, looked up by name.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As RefFieldFertilizationDataTable = CType(MyBase.Clone,RefFieldFertilizationDataTable)
            cln.InitVars
            Return cln
        End Function
        
        ''' <summary>
        ''' The base Clone and Copy call this, so copies come back as this typed class rather than a
        ''' plain DataTable.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New RefFieldFertilizationDataTable()
        End Function
        
        ''' <summary>
        ''' Looks columns up by name; if a column with that name is missing, the lookup returns
        ''' Nothing and the field becomes Nothing.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnidref = MyBase.Columns("idref")
            Me.columnFertilizationType_Id = MyBase.Columns("FertilizationType_Id")
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Private Sub InitClass()
            ' idref is mapped as an XML attribute of the row element, while the link column stays
            ' hidden and is never written as row content.
            Me.columnidref = New Global.System.Data.DataColumn("idref", GetType(String), Nothing, Global.System.Data.MappingType.Attribute)
            MyBase.Columns.Add(Me.columnidref)
            Me.columnFertilizationType_Id = New Global.System.Data.DataColumn("FertilizationType_Id", GetType(Integer), Nothing, Global.System.Data.MappingType.Hidden)
            MyBase.Columns.Add(Me.columnFertilizationType_Id)
            ' An empty namespace makes idref an unqualified attribute instead of taking the
            ' table's namespace.
            Me.columnidref.Namespace = ""
        End Sub
        
        ''' <summary>
        ''' Returns a detached row whose columns hold their defaults until it is filled and added.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function NewRefFieldFertilizationRow() As RefFieldFertilizationRow
            Return CType(Me.NewRow,RefFieldFertilizationRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New RefFieldFertilizationRow(builder)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(RefFieldFertilizationRow)
        End Function
        
        ''' <summary>
        ''' Base handling runs first; the typed event is then raised only if a handler is attached.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.RefFieldFertilizationRowChangedEvent) Is Nothing) Then
                RaiseEvent RefFieldFertilizationRowChanged(Me, New RefFieldFertilizationRowChangeEvent(CType(e.Row,RefFieldFertilizationRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Raised before the change is applied; an exception from a handler cancels the change.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.RefFieldFertilizationRowChangingEvent) Is Nothing) Then
                RaiseEvent RefFieldFertilizationRowChanging(Me, New RefFieldFertilizationRowChangeEvent(CType(e.Row,RefFieldFertilizationRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Raised after the row is marked deleted; it stays in Rows with RowState Deleted until
        ''' changes are accepted.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.RefFieldFertilizationRowDeletedEvent) Is Nothing) Then
                RaiseEvent RefFieldFertilizationRowDeleted(Me, New RefFieldFertilizationRowChangeEvent(CType(e.Row,RefFieldFertilizationRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Raised before deletion, while the row's current values are still readable.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.RefFieldFertilizationRowDeletingEvent) Is Nothing) Then
                RaiseEvent RefFieldFertilizationRowDeleting(Me, New RefFieldFertilizationRowChangeEvent(CType(e.Row,RefFieldFertilizationRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Removes the row from the table outright instead of leaving it in the Deleted state.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub RemoveRefFieldFertilizationRow(ByVal row As RefFieldFertilizationRow)
            Me.Rows.Remove(row)
        End Sub
        
        ''' <summary>
        ''' XmlSchemaProviderAttribute on this class names this method, so XML serialization calls
        ''' it for the table's schema; it follows the same steps as the other table's version, with
        ''' its own class name as the fixed tableTypeName.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence
            Dim ds As agroxmlDocType = New agroxmlDocType
            Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "RefFieldFertilizationDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            ' The full DataSet schema is produced here too, so whichever table is serialized first
            ' registers it for both.
            Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream
                Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream
                Try 
                    Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                    ' s1 holds the reference bytes; s2 is cleared with SetLength(0) and refilled
                    ' for each candidate in the loop.
                    dsSchema.Write(s1)
                    Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                        s2.SetLength(0)
                        schema.Write(s2)
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0
                            
                            ' Both streams advance one byte per test; the loop ends on the first
                            ' unequal pair or at the end of s1.
                            Do While ((s1.Position <> s1.Length)  _
                                        AndAlso (s1.ReadByte = s2.ReadByte))
                                
                                
                            Loop
                            ' Ending at the end of s1 is taken as a match, and the method returns
                            ' without adding dsSchema to the set.
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If
                        
                    Loop
                Finally
                    ' Closing both streams here covers the early Return and any exception thrown
                    ' while writing a schema.
                    If (Not (s1) Is Nothing) Then
                        s1.Close
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close
                    End If
                End Try
            End If
            ' No matching schema was found, so the DataSet schema is added before the type is
            ' returned.
            xs.Add(dsSchema)
            Return type
        End Function
    End Class
    
End Class
