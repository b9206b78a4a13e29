''' Row classes, row-change event classes and handler delegates of the typed DataSet agroxmlDocType,
''' written in the generator's form from the columns and relations its tables declare in InitClass.
Partial Public Class agroxmlDocType

    ''' <summary>
    ''' Handler signature for events carrying a HarvestTypeRowChangeEvent. Like every delegate in
    ''' this group, it hands the handler the changed row already typed, together with its
    ''' DataRowAction.
    ''' </summary>
    Public Delegate Sub HarvestTypeRowChangeEventHandler(ByVal sender As Object, ByVal e As HarvestTypeRowChangeEvent)
    Public Delegate Sub RefFieldHarvestRowChangeEventHandler(ByVal sender As Object, ByVal e As RefFieldHarvestRowChangeEvent)
    Public Delegate Sub PrimaryProductRowChangeEventHandler(ByVal sender As Object, ByVal e As PrimaryProductRowChangeEvent)
    Public Delegate Sub HarvestedQuantityRowChangeEventHandler(ByVal sender As Object, ByVal e As HarvestedQuantityRowChangeEvent)
    Public Delegate Sub YieldQuantityRowChangeEventHandler(ByVal sender As Object, ByVal e As YieldQuantityRowChangeEvent)
    ''' <summary>
    ''' Fertilizer rows sit under FertilizationType, through the relation
    ''' "FertilizationType_Fertilizer" that FertilizerRow.FertilizationTypeRow reads.
    ''' </summary>
    Public Delegate Sub FertilizerRowChangeEventHandler(ByVal sender As Object, ByVal e As FertilizerRowChangeEvent)
    Public Delegate Sub AmountAppliedRowChangeEventHandler(ByVal sender As Object, ByVal e As AmountAppliedRowChangeEvent)
    Public Delegate Sub AgentTotalRowChangeEventHandler(ByVal sender As Object, ByVal e As AgentTotalRowChangeEvent)
    Public Delegate Sub WorkProcessRowChangeEventHandler(ByVal sender As Object, ByVal e As WorkProcessRowChangeEvent)
    ''' <summary>
    ''' Polygon rows are reached from SpatialDataRow.GetPolygonRows and are the parent that
    ''' ExteriorRow.PolygonRow looks up.
    ''' </summary>
    Public Delegate Sub PolygonRowChangeEventHandler(ByVal sender As Object, ByVal e As PolygonRowChangeEvent)
    Public Delegate Sub ExteriorRowChangeEventHandler(ByVal sender As Object, ByVal e As ExteriorRowChangeEvent)
    Public Delegate Sub LinearRingRowChangeEventHandler(ByVal sender As Object, ByVal e As LinearRingRowChangeEvent)
    ''' <summary>
    ''' Coordinates rows form the lowest level of the geometry chain: Field, SpatialData, Polygon,
    ''' Exterior, LinearRing, Coordinates.
    ''' </summary>
    Public Delegate Sub CoordinatesRowChangeEventHandler(ByVal sender As Object, ByVal e As CoordinatesRowChangeEvent)
    Public Delegate Sub RecipientRowChangeEventHandler(ByVal sender As Object, ByVal e As RecipientRowChangeEvent)
    Public Delegate Sub FarmRowChangeEventHandler(ByVal sender As Object, ByVal e As FarmRowChangeEvent)
    Public Delegate Sub AddressRowChangeEventHandler(ByVal sender As Object, ByVal e As AddressRowChangeEvent)
    ''' <summary>
    ''' Field rows own Area and SpatialData children, through the relations "Field_Area" and
    ''' "Field_SpatialData".
    ''' </summary>
    Public Delegate Sub FieldRowChangeEventHandler(ByVal sender As Object, ByVal e As FieldRowChangeEvent)
    Public Delegate Sub AreaRowChangeEventHandler(ByVal sender As Object, ByVal e As AreaRowChangeEvent)
    Public Delegate Sub SpatialDataRowChangeEventHandler(ByVal sender As Object, ByVal e As SpatialDataRowChangeEvent)
    Public Delegate Sub MoistureRowChangeEventHandler(ByVal sender As Object, ByVal e As MoistureRowChangeEvent)
    Public Delegate Sub FertilizationTypeRowChangeEventHandler(ByVal sender As Object, ByVal e As FertilizationTypeRowChangeEvent)
    ''' <summary>
    ''' RefFieldFertilization rows hang under FertilizationType, mirroring RefFieldHarvest under
    ''' HarvestType.
    ''' </summary>
    Public Delegate Sub RefFieldFertilizationRowChangeEventHandler(ByVal sender As Object, ByVal e As RefFieldFertilizationRowChangeEvent)

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class HarvestTypeRow
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' Holds the owning table already cast to HarvestTypeDataTable. Every accessor below
        ''' reaches its column objects through it instead of casting Me.Table on each call.
        ''' </summary>
        Private tableHarvestType As HarvestTypeDataTable

        ''' <summary>
        ''' Friend, so only code in this assembly can build a HarvestTypeRow. The builder ties the
        ''' new row to its table in MyBase.New, which is why Me.Table is usable on the next line.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            ' Casts the owning table once. A builder from any other table type makes this CType
            ' throw InvalidCastException, and the row is never constructed.
            Me.tableHarvestType = CType(Me.Table,HarvestTypeDataTable)
        End Sub

        ''' <summary>
        ''' The row's own id column. Its getter has no Try, so a DBNull here escapes as a plain
        ''' InvalidCastException, not as the StrongTypingException the guarded accessors raise.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property HarvestType_Id() As Integer
            Get
                ' Reads the cell by column object, not by name. A renamed column in the table
                ' definition therefore stays correct here as long as the column field is kept.
                Return CType(Me(Me.tableHarvestType.HarvestType_IdColumn),Integer)
            End Get
            Set
                Me(Me.tableHarvestType.HarvestType_IdColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The link to the owning WorkProcess row. It may be DBNull, so call IsWorkProcess_IdNull
        ''' before reading it where a missing link is possible.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property WorkProcess_Id() As Integer
            Get
                ' CType of a DBNull cell to Integer throws InvalidCastException. The Catch
                ' rethrows it as StrongTypingException, naming the column and the table, with the
                ' original kept as inner exception.
                Try 
                    Return CType(Me(Me.tableHarvestType.WorkProcess_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte WorkProcess_Id in Tabelle HarvestType ist DBNull.", e)
                End Try
            End Get
            Set
                ' Assigning through the indexer goes through DataRow validation. A value the
                ' column cannot hold makes the assignment throw, and nothing is written.
                Me(Me.tableHarvestType.WorkProcess_IdColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Navigates the relation "WorkProcess_HarvestType" from the child side. The getter returns
        ''' the matching WorkProcessRow, or Nothing when none matches. The setter passes the given
        ''' parent to SetParentRow, which copies the parent's key values into this row's related
        ''' columns.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property WorkProcessRow() As WorkProcessRow
            Get
                ' The relation is looked up by its name string on every call. The name must match
                ' the one the parent side uses in WorkProcessRow.GetHarvestTypeRows.
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("WorkProcess_HarvestType")),WorkProcessRow)
            End Get
            Set
                Me.SetParentRow(value, Me.Table.ParentRelations("WorkProcess_HarvestType"))
            End Set
        End Property

        ''' <summary>
        ''' True when WorkProcess_Id holds DBNull. This is the way to test for a missing link
        ''' without the getter throwing.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsWorkProcess_IdNull() As Boolean
            Return Me.IsNull(Me.tableHarvestType.WorkProcess_IdColumn)
        End Function

        ''' <summary>
        ''' Writes DBNull (Convert.DBNull is DBNull.Value) into the link column. From then on the
        ''' WorkProcess_Id getter throws StrongTypingException until a value is set again.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetWorkProcess_IdNull()
            Me(Me.tableHarvestType.WorkProcess_IdColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Returns the RefFieldHarvest rows that belong to this harvest entry, through the relation
        ''' "HarvestType_RefFieldHarvest".
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function GetRefFieldHarvestRows() As RefFieldHarvestRow()
            ' Looking up a relation name that the table does not have yields Nothing. The method
            ' then returns an empty array rather than throwing, so a renamed relation shows up as
            ' "no children", not as an error.
            If (Me.Table.ChildRelations("HarvestType_RefFieldHarvest") Is Nothing) Then
                ' An array declared with upper bound -1 has 0 elements (−1 + 1). Callers can loop
                ' over the result without checking for Nothing.
                Return New RefFieldHarvestRow(-1) {}
            Else
                ' GetChildRows returns DataRow(). The CType to RefFieldHarvestRow() succeeds only
                ' when the returned array is of that element type; otherwise it throws
                ' InvalidCastException.
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("HarvestType_RefFieldHarvest")),RefFieldHarvestRow())
            End If
        End Function

        ''' <summary>
        ''' A harvest entry can own several PrimaryProduct rows, each with its own harvested
        ''' quantity, yield and moisture below it.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function GetPrimaryProductRows() As PrimaryProductRow()
            ' Same name check as the other child lookups: a missing relation
            ' "HarvestType_PrimaryProduct" gives 0 rows instead of an exception.
            If (Me.Table.ChildRelations("HarvestType_PrimaryProduct") Is Nothing) Then
                Return New PrimaryProductRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("HarvestType_PrimaryProduct")),PrimaryProductRow())
            End If
        End Function

    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class HarvestTypeRowChangeEvent
        Inherits Global.System.EventArgs

        ''' <summary>
        ''' The changed row, fixed by the constructor and exposed only through the read-only Row
        ''' property, so a handler cannot replace it.
        ''' </summary>
        Private eventRow As HarvestTypeRow

        ''' <summary>
        ''' What happened to the row, as a DataRowAction value such as Add, Change, Delete, Commit
        ''' or Rollback.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction

        ''' <summary>
        ''' Stores both arguments as given, with no checks. A Nothing row reaches handlers as
        ''' Nothing.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As HarvestTypeRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As HarvestTypeRow
            Get
                ' Returns the row held since construction. For a deleted row its current values
                ' may no longer be readable.
                Return Me.eventRow
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                ' Handlers branch on this value to tell, for example, an added row from a deleted
                ' one.
                Return Me.eventAction
            End Get
        End Property
    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class RefFieldHarvestRow
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' The owning table already cast to RefFieldHarvestDataTable, set once in the constructor
        ''' and used by every accessor of this class.
        ''' </summary>
        Private tableRefFieldHarvest As RefFieldHarvestDataTable

        ''' <summary>
        ''' Friend constructor, reached only within this assembly. The builder supplies the table
        ''' that the next line casts.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            ' Throws InvalidCastException when the builder's table is not a
            ' RefFieldHarvestDataTable, so a RefFieldHarvestRow always belongs to such a table.
            Me.tableRefFieldHarvest = CType(Me.Table,RefFieldHarvestDataTable)
        End Sub

        ''' <summary>
        ''' The idref column as String. Reading it while it holds DBNull throws
        ''' StrongTypingException, so check IsidrefNull first where the value may be absent.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property idref() As String
            Get
                Try 
                    ' Converting DBNull to String also fails with InvalidCastException, which the
                    ' Catch below turns into the typed exception.
                    Return CType(Me(Me.tableRefFieldHarvest.idrefColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte idref in Tabelle RefFieldHarvest ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRefFieldHarvest.idrefColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The HarvestType_Id column of this row. Unlike HarvestTypeRow's own id, this accessor is
        ''' guarded by Try and reports DBNull as StrongTypingException.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property HarvestType_Id() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableRefFieldHarvest.HarvestType_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte HarvestType_Id in Tabelle RefFieldHarvest ist DBNull.", e)
                End Try
            End Get
            Set
                ' Setting the id directly changes which HarvestType row the relation finds,
                ' without checking that a row with that key exists.
                Me(Me.tableRefFieldHarvest.HarvestType_IdColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Parent lookup through "HarvestType_RefFieldHarvest", the same name
        ''' HarvestTypeRow.GetRefFieldHarvestRows uses. Both directions stay consistent only while
        ''' the two strings agree.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property HarvestTypeRow() As HarvestTypeRow
            Get
                ' Returns Nothing when no HarvestType row matches the link. Callers must test the
                ' result before using it.
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("HarvestType_RefFieldHarvest")),HarvestTypeRow)
            End Get
            Set
                ' The setter sets this row's link to the given parent's key through SetParentRow,
                ' leaving the parent row itself unchanged.
                Me.SetParentRow(value, Me.Table.ParentRelations("HarvestType_RefFieldHarvest"))
            End Set
        End Property

        ''' <summary>
        ''' True only for DBNull. An empty string counts as a value and returns False.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsidrefNull() As Boolean
            Return Me.IsNull(Me.tableRefFieldHarvest.idrefColumn)
        End Function

        ''' <summary>
        ''' Puts DBNull into idref. Afterwards IsidrefNull returns True and the getter throws.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetidrefNull()
            Me(Me.tableRefFieldHarvest.idrefColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Tests the link column for DBNull before HarvestTypeRow or the HarvestType_Id getter is
        ''' used.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsHarvestType_IdNull() As Boolean
            Return Me.IsNull(Me.tableRefFieldHarvest.HarvestType_IdColumn)
        End Function

        ''' <summary>
        ''' Clears the link to the harvest entry. The row stays in its table, and only the relation
        ''' no longer finds a parent for it.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetHarvestType_IdNull()
            Me(Me.tableRefFieldHarvest.HarvestType_IdColumn) = Global.System.Convert.DBNull
        End Sub

    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class RefFieldHarvestRowChangeEvent
        Inherits Global.System.EventArgs

        ''' <summary>
        ''' The RefFieldHarvest row the event reports, readable through Row.
        ''' </summary>
        Private eventRow As RefFieldHarvestRow

        ''' <summary>
        ''' The kind of change, passed in by whoever raises the event.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction

        ''' <summary>
        ''' Plain holder: it keeps both values and adds no behaviour of its own.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As RefFieldHarvestRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As RefFieldHarvestRow
            Get
                Return Me.eventRow
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class PrimaryProductRow
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' The owning PrimaryProductDataTable, cast once when the row is built.
        ''' </summary>
        Private tablePrimaryProduct As PrimaryProductDataTable

        ''' <summary>
        ''' Only callable inside this assembly. The base constructor attaches the row to the
        ''' builder's table before the cast below.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            ' A builder for any other table type makes this cast throw, so no PrimaryProductRow
            ' exists outside a PrimaryProductDataTable.
            Me.tablePrimaryProduct = CType(Me.Table,PrimaryProductDataTable)
        End Sub

        ''' <summary>
        ''' The product row's own id, read without Try. DBNull here gives InvalidCastException, not
        ''' StrongTypingException.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property PrimaryProduct_Id() As Integer
            Get
                ' Returned as Integer by CType. A stored value that does not convert to Integer
                ' throws as well.
                Return CType(Me(Me.tablePrimaryProduct.PrimaryProduct_IdColumn),Integer)
            End Get
            Set
                Me(Me.tablePrimaryProduct.PrimaryProduct_IdColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Links this product to its HarvestType row. The Try turns a DBNull link into
        ''' StrongTypingException with the column and table in the message.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property HarvestType_Id() As Integer
            Get
                Try 
                    Return CType(Me(Me.tablePrimaryProduct.HarvestType_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte HarvestType_Id in Tabelle PrimaryProduct ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePrimaryProduct.HarvestType_IdColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Parent harvest entry through "HarvestType_PrimaryProduct"; it is Nothing when the link
        ''' matches no row.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property HarvestTypeRow() As HarvestTypeRow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("HarvestType_PrimaryProduct")),HarvestTypeRow)
            End Get
            Set
                ' SetParentRow writes the parent's key into this row, so afterwards HarvestType_Id
                ' reflects the chosen parent.
                Me.SetParentRow(value, Me.Table.ParentRelations("HarvestType_PrimaryProduct"))
            End Set
        End Property

        ''' <summary>
        ''' Check this before reading HarvestType_Id on products that were added without a harvest
        ''' entry.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsHarvestType_IdNull() As Boolean
            Return Me.IsNull(Me.tablePrimaryProduct.HarvestType_IdColumn)
        End Function

        ''' <summary>
        ''' Detaches the product from its harvest entry by writing DBNull into the link column.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetHarvestType_IdNull()
            Me(Me.tablePrimaryProduct.HarvestType_IdColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The harvested-quantity children of this product, through
        ''' "PrimaryProduct_HarvestedQuantity". The method returns 0 rows when that relation name is
        ''' unknown to the table.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function GetHarvestedQuantityRows() As HarvestedQuantityRow()
            If (Me.Table.ChildRelations("PrimaryProduct_HarvestedQuantity") Is Nothing) Then
                ' An empty array of length 0, so loops over the result simply do nothing.
                Return New HarvestedQuantityRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("PrimaryProduct_HarvestedQuantity")),HarvestedQuantityRow())
            End If
        End Function

        ''' <summary>
        ''' The yield-quantity children, through "PrimaryProduct_YieldQuantity". They are kept apart
        ''' from the harvested quantities although both tables have the same columns.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function GetYieldQuantityRows() As YieldQuantityRow()
            If (Me.Table.ChildRelations("PrimaryProduct_YieldQuantity") Is Nothing) Then
                Return New YieldQuantityRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("PrimaryProduct_YieldQuantity")),YieldQuantityRow())
            End If
        End Function

        ''' <summary>
        ''' Moisture children through "PrimaryProduct_Moisture", the third child list of a product.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function GetMoistureRows() As MoistureRow()
            ' A relation name missing from the table yields Nothing here, and the method then
            ' falls back to the empty array.
            If (Me.Table.ChildRelations("PrimaryProduct_Moisture") Is Nothing) Then
                Return New MoistureRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("PrimaryProduct_Moisture")),MoistureRow())
            End If
        End Function

    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class PrimaryProductRowChangeEvent
        Inherits Global.System.EventArgs

        ''' <summary>
        ''' Event data for a PrimaryProduct row; the row stays fixed after construction.
        ''' </summary>
        Private eventRow As PrimaryProductRow

        Private eventAction As Global.System.Data.DataRowAction

        ''' <summary>
        ''' Keeps the row and the action exactly as passed.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As PrimaryProductRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As PrimaryProductRow
            Get
                Return Me.eventRow
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class HarvestedQuantityRow
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' The owning HarvestedQuantityDataTable, used by the accessors below.
        ''' </summary>
        Private tableHarvestedQuantity As HarvestedQuantityDataTable

        ''' <summary>
        ''' Friend constructor; the builder decides the table that the next line casts.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableHarvestedQuantity = CType(Me.Table,HarvestedQuantityDataTable)
        End Sub

        ''' <summary>
        ''' The unit column uom, as text. Reading it while it holds DBNull throws
        ''' StrongTypingException.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property uom() As String
            Get
                Try 
                    Return CType(Me(Me.tableHarvestedQuantity.uomColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte uom in Tabelle HarvestedQuantity ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableHarvestedQuantity.uomColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The quantity itself as String. Turning it into a number is left to the caller, and that
        ''' parse can fail if the text is not numeric.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property HarvestedQuantity_Text() As String
            Get
                ' Two different failures surface separately here: DBNull throws
                ' StrongTypingException, while a value that is present but not a number only fails
                ' later, in the caller's parse.
                Try 
                    Return CType(Me(Me.tableHarvestedQuantity.HarvestedQuantity_TextColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte HarvestedQuantity_Text in Tabelle HarvestedQuantity ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableHarvestedQuantity.HarvestedQuantity_TextColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The link to the owning PrimaryProduct row, guarded by Try like every link column.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property PrimaryProduct_Id() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableHarvestedQuantity.PrimaryProduct_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte PrimaryProduct_Id in Tabelle HarvestedQuantity ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableHarvestedQuantity.PrimaryProduct_IdColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Walks up through "PrimaryProduct_HarvestedQuantity". Reading
        ''' PrimaryProductRow.HarvestTypeRow next then reaches the harvest entry two levels up.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property PrimaryProductRow() As PrimaryProductRow
            Get
                ' Returns Nothing for a quantity whose link matches no product row.
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("PrimaryProduct_HarvestedQuantity")),PrimaryProductRow)
            End Get
            Set
                Me.SetParentRow(value, Me.Table.ParentRelations("PrimaryProduct_HarvestedQuantity"))
            End Set
        End Property

        ''' <summary>
        ''' Lets a caller tell "no unit given" from a real unit before reading uom.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsuomNull() As Boolean
            Return Me.IsNull(Me.tableHarvestedQuantity.uomColumn)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetuomNull()
            ' Stores DBNull, so the unit is unset and IsuomNull then returns True.
            Me(Me.tableHarvestedQuantity.uomColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' True when the quantity text is DBNull. The getter would throw for such a row.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsHarvestedQuantity_TextNull() As Boolean
            Return Me.IsNull(Me.tableHarvestedQuantity.HarvestedQuantity_TextColumn)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetHarvestedQuantity_TextNull()
            ' Clears the quantity text. An empty string would instead count as a value.
            Me(Me.tableHarvestedQuantity.HarvestedQuantity_TextColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Detects a quantity row that is not linked to any product.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsPrimaryProduct_IdNull() As Boolean
            Return Me.IsNull(Me.tableHarvestedQuantity.PrimaryProduct_IdColumn)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetPrimaryProduct_IdNull()
            ' Removes the product link. The row stays in the table, but PrimaryProductRow then
            ' finds no parent.
            Me(Me.tableHarvestedQuantity.PrimaryProduct_IdColumn) = Global.System.Convert.DBNull
        End Sub

    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class HarvestedQuantityRowChangeEvent
        Inherits Global.System.EventArgs

        ''' <summary>
        ''' The HarvestedQuantity row the event reports.
        ''' </summary>
        Private eventRow As HarvestedQuantityRow

        Private eventAction As Global.System.Data.DataRowAction

        ''' <summary>
        ''' Stores row and action unchecked, as every event class in this file does.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As HarvestedQuantityRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As HarvestedQuantityRow
            Get
                Return Me.eventRow
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class YieldQuantityRow
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' The owning YieldQuantityDataTable, cast once in the constructor.
        ''' </summary>
        Private tableYieldQuantity As YieldQuantityDataTable

        ''' <summary>
        ''' Only assembly-internal code creates rows; the base call binds the row to the builder's
        ''' table.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableYieldQuantity = CType(Me.Table,YieldQuantityDataTable)
        End Sub

        ''' <summary>
        ''' Unit of the yield as text. Same DBNull rule as the other String accessors: check
        ''' IsuomNull first.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property uom() As String
            Get
                Try 
                    Return CType(Me(Me.tableYieldQuantity.uomColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte uom in Tabelle YieldQuantity ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableYieldQuantity.uomColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The yield as String. Like HarvestedQuantity_Text, it needs parsing by the caller before
        ''' any arithmetic.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property YieldQuantity_Text() As String
            Get
                Try 
                    ' A DBNull value here reaches the Catch and becomes StrongTypingException.
                    Return CType(Me(Me.tableYieldQuantity.YieldQuantity_TextColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte YieldQuantity_Text in Tabelle YieldQuantity ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableYieldQuantity.YieldQuantity_TextColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The link to the owning product, the same column name as in HarvestedQuantity and
        ''' Moisture, but in its own table.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property PrimaryProduct_Id() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableYieldQuantity.PrimaryProduct_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte PrimaryProduct_Id in Tabelle YieldQuantity ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableYieldQuantity.PrimaryProduct_IdColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Parent product through "PrimaryProduct_YieldQuantity"; it is Nothing when no product row
        ''' matches.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property PrimaryProductRow() As PrimaryProductRow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("PrimaryProduct_YieldQuantity")),PrimaryProductRow)
            End Get
            Set
                ' Passing a product row from another DataSet cannot be resolved through this
                ' relation, so SetParentRow throws.
                Me.SetParentRow(value, Me.Table.ParentRelations("PrimaryProduct_YieldQuantity"))
            End Set
        End Property

        ''' <summary>
        ''' Tests the unit column for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsuomNull() As Boolean
            Return Me.IsNull(Me.tableYieldQuantity.uomColumn)
        End Function

        ''' <summary>
        ''' Sets the unit to DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetuomNull()
            Me(Me.tableYieldQuantity.uomColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Tests the yield text for DBNull before the getter is used.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsYieldQuantity_TextNull() As Boolean
            Return Me.IsNull(Me.tableYieldQuantity.YieldQuantity_TextColumn)
        End Function

        ''' <summary>
        ''' Unsets the yield text by writing DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetYieldQuantity_TextNull()
            Me(Me.tableYieldQuantity.YieldQuantity_TextColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Detects a yield row with no product link.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsPrimaryProduct_IdNull() As Boolean
            Return Me.IsNull(Me.tableYieldQuantity.PrimaryProduct_IdColumn)
        End Function

        ''' <summary>
        ''' Cuts the yield row loose from its product. PrimaryProductRow.GetYieldQuantityRows will
        ''' no longer list it.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetPrimaryProduct_IdNull()
            Me(Me.tableYieldQuantity.PrimaryProduct_IdColumn) = Global.System.Convert.DBNull
        End Sub

    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class YieldQuantityRowChangeEvent
        Inherits Global.System.EventArgs

        ''' <summary>
        ''' The YieldQuantity row the event concerns.
        ''' </summary>
        Private eventRow As YieldQuantityRow

        Private eventAction As Global.System.Data.DataRowAction

        ''' <summary>
        ''' Stores the two values. EventArgs itself carries no data, hence the bare MyBase.New.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As YieldQuantityRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As YieldQuantityRow
            Get
                Return Me.eventRow
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class FertilizerRow
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' The owning FertilizerDataTable, used for both column accessors below.
        ''' </summary>
        Private tableFertilizer As FertilizerDataTable

        ''' <summary>
        ''' Friend constructor; the table is fixed by the builder before the cast.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableFertilizer = CType(Me.Table,FertilizerDataTable)
        End Sub

        ''' <summary>
        ''' The kind of fertiliser as text. A DBNull cell makes this getter throw
        ''' StrongTypingException.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property TypeOfFertilizer() As String
            Get
                Try 
                    Return CType(Me(Me.tableFertilizer.TypeOfFertilizerColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte TypeOfFertilizer in Tabelle Fertilizer ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableFertilizer.TypeOfFertilizerColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The link to the owning FertilizationType row. This is the same link column name that
        ''' AmountApplied and RefFieldFertilization use for their own parent.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property FertilizationType_Id() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableFertilizer.FertilizationType_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte FertilizationType_Id in Tabelle Fertilizer ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableFertilizer.FertilizationType_IdColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Parent through "FertilizationType_Fertilizer", the name that
        ''' FertilizationTypeRow.GetFertilizerRows also uses from the parent side.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property FertilizationTypeRow() As FertilizationTypeRow
            Get
                ' Returns Nothing when no FertilizationType row matches the link.
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("FertilizationType_Fertilizer")),FertilizationTypeRow)
            End Get
            Set
                Me.SetParentRow(value, Me.Table.ParentRelations("FertilizationType_Fertilizer"))
            End Set
        End Property

        ''' <summary>
        ''' Tests TypeOfFertilizer for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsTypeOfFertilizerNull() As Boolean
            Return Me.IsNull(Me.tableFertilizer.TypeOfFertilizerColumn)
        End Function

        ''' <summary>
        ''' Writes DBNull into TypeOfFertilizer.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetTypeOfFertilizerNull()
            Me(Me.tableFertilizer.TypeOfFertilizerColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' True when the fertiliser is not tied to any fertilization entry.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsFertilizationType_IdNull() As Boolean
            Return Me.IsNull(Me.tableFertilizer.FertilizationType_IdColumn)
        End Function

        ''' <summary>
        ''' Clears the link; FertilizationTypeRow then returns Nothing for this row.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetFertilizationType_IdNull()
            Me(Me.tableFertilizer.FertilizationType_IdColumn) = Global.System.Convert.DBNull
        End Sub

    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class FertilizerRowChangeEvent
        Inherits Global.System.EventArgs

        ''' <summary>
        ''' The Fertilizer row the event reports.
        ''' </summary>
        Private eventRow As FertilizerRow

        Private eventAction As Global.System.Data.DataRowAction

        ''' <summary>
        ''' Takes row and action as passed.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As FertilizerRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As FertilizerRow
            Get
                Return Me.eventRow
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class AmountAppliedRow
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' The owning AmountAppliedDataTable.
        ''' </summary>
        Private tableAmountApplied As AmountAppliedDataTable

        ''' <summary>
        ''' Builds the row on the builder's table; the cast that follows needs that table to be an
        ''' AmountAppliedDataTable.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableAmountApplied = CType(Me.Table,AmountAppliedDataTable)
        End Sub

        ''' <summary>
        ''' The row's own id, without Try: a DBNull here surfaces as InvalidCastException.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property AmountApplied_Id() As Integer
            Get
                ' No Try, unlike the link column below, so the two columns report a DBNull with
                ' different exception types.
                Return CType(Me(Me.tableAmountApplied.AmountApplied_IdColumn),Integer)
            End Get
            Set
                Me(Me.tableAmountApplied.AmountApplied_IdColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The link to the FertilizationType row this amount belongs to. Its Try turns DBNull into
        ''' StrongTypingException.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property FertilizationType_Id() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableAmountApplied.FertilizationType_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte FertilizationType_Id in Tabelle AmountApplied ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAmountApplied.FertilizationType_IdColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Parent through "FertilizationType_AmountApplied".
        ''' FertilizationTypeRow.GetAmountAppliedRows walks the same relation downwards.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property FertilizationTypeRow() As FertilizationTypeRow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("FertilizationType_AmountApplied")),FertilizationTypeRow)
            End Get
            Set
                ' The setter copies the given parent's key values into this row's related columns.
                Me.SetParentRow(value, Me.Table.ParentRelations("FertilizationType_AmountApplied"))
            End Set
        End Property

        ''' <summary>
        ''' Tests the link column for DBNull before the getter or the parent lookup is used.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsFertilizationType_IdNull() As Boolean
            Return Me.IsNull(Me.tableAmountApplied.FertilizationType_IdColumn)
        End Function

        ''' <summary>
        ''' Detaches the amount from its fertilization entry.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetFertilizationType_IdNull()
            Me(Me.tableAmountApplied.FertilizationType_IdColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' AgentTotal children through "AmountApplied_AgentTotal". The result is empty when the
        ''' relation name is unknown and also when no child rows exist, so the two cases look alike.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function GetAgentTotalRows() As AgentTotalRow()
            If (Me.Table.ChildRelations("AmountApplied_AgentTotal") Is Nothing) Then
                Return New AgentTotalRow(-1) {}
            Else
                ' The cast to AgentTotalRow() throws InvalidCastException if the returned array
                ' has another element type.
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("AmountApplied_AgentTotal")),AgentTotalRow())
            End If
        End Function

    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class AmountAppliedRowChangeEvent
        Inherits Global.System.EventArgs

        ''' <summary>
        ''' The AmountApplied row the event concerns.
        ''' </summary>
        Private eventRow As AmountAppliedRow

        Private eventAction As Global.System.Data.DataRowAction

        ''' <summary>
        ''' Stores row and action without checks.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As AmountAppliedRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As AmountAppliedRow
            Get
                Return Me.eventRow
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class AgentTotalRow
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' The owning AgentTotalDataTable, cast once.
        ''' </summary>
        Private tableAgentTotal As AgentTotalDataTable

        ''' <summary>
        ''' Assembly-internal constructor; it binds the row and caches its table.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableAgentTotal = CType(Me.Table,AgentTotalDataTable)
        End Sub

        ''' <summary>
        ''' Unit of the agent total as text; a DBNull here throws StrongTypingException on read.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property uom() As String
            Get
                Try 
                    Return CType(Me(Me.tableAgentTotal.uomColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte uom in Tabelle AgentTotal ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAgentTotal.uomColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The total as String; a numeric value needs parsing by the caller.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property AgentTotal_Text() As String
            Get
                Try 
                    Return CType(Me(Me.tableAgentTotal.AgentTotal_TextColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte AgentTotal_Text in Tabelle AgentTotal ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAgentTotal.AgentTotal_TextColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The link to the owning AmountApplied row, which the parent's AmountApplied_Id is matched
        ''' against through the relation.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property AmountApplied_Id() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableAgentTotal.AmountApplied_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte AmountApplied_Id in Tabelle AgentTotal ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAgentTotal.AmountApplied_IdColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Parent amount through "AmountApplied_AgentTotal". From there, FertilizationTypeRow
        ''' reaches the fertilization entry and WorkProcessRow the work process: three steps up from
        ''' an AgentTotal row.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property AmountAppliedRow() As AmountAppliedRow
            Get
                ' Returns Nothing when the link matches no AmountApplied row. A chained call such
                ' as AmountAppliedRow.FertilizationTypeRow would then throw
                ' NullReferenceException.
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("AmountApplied_AgentTotal")),AmountAppliedRow)
            End Get
            Set
                Me.SetParentRow(value, Me.Table.ParentRelations("AmountApplied_AgentTotal"))
            End Set
        End Property

        ''' <summary>
        ''' Tests the unit for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsuomNull() As Boolean
            Return Me.IsNull(Me.tableAgentTotal.uomColumn)
        End Function

        ''' <summary>
        ''' Sets the unit to DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetuomNull()
            Me(Me.tableAgentTotal.uomColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Tests the total text for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsAgentTotal_TextNull() As Boolean
            Return Me.IsNull(Me.tableAgentTotal.AgentTotal_TextColumn)
        End Function

        ''' <summary>
        ''' Clears the total text.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetAgentTotal_TextNull()
            Me(Me.tableAgentTotal.AgentTotal_TextColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Detects an agent total that is not linked to any amount.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsAmountApplied_IdNull() As Boolean
            Return Me.IsNull(Me.tableAgentTotal.AmountApplied_IdColumn)
        End Function

        ''' <summary>
        ''' Removes the link to the amount row.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetAmountApplied_IdNull()
            Me(Me.tableAgentTotal.AmountApplied_IdColumn) = Global.System.Convert.DBNull
        End Sub

    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class AgentTotalRowChangeEvent
        Inherits Global.System.EventArgs

        ''' <summary>
        ''' The AgentTotal row the event reports.
        ''' </summary>
        Private eventRow As AgentTotalRow

        Private eventAction As Global.System.Data.DataRowAction

        ''' <summary>
        ''' Keeps row and action unchanged for handlers.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As AgentTotalRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As AgentTotalRow
            Get
                Return Me.eventRow
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class WorkProcessRow
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' The owning WorkProcessDataTable, the top of both the harvest and the fertilization
        ''' chains.
        ''' </summary>
        Private tableWorkProcess As WorkProcessDataTable

        ''' <summary>
        ''' Friend constructor; the builder's table must be a WorkProcessDataTable or the cast below
        ''' throws.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableWorkProcess = CType(Me.Table,WorkProcessDataTable)
        End Sub

        ''' <summary>
        ''' The start time as String, not Date. Parsing and time-zone handling are left to the
        ''' caller, and a DBNull throws StrongTypingException on read.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property StartDateTime() As String
            Get
                Try 
                    Return CType(Me(Me.tableWorkProcess.StartDateTimeColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte StartDateTime in Tabelle WorkProcess ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableWorkProcess.StartDateTimeColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The end time, held as text like the start. Nothing in this class checks that the end
        ''' lies after the start.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property EndDateTime() As String
            Get
                Try 
                    Return CType(Me(Me.tableWorkProcess.EndDateTimeColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte EndDateTime in Tabelle WorkProcess ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableWorkProcess.EndDateTimeColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The row's own id, read without Try. Child rows of HarvestType and FertilizationType find
        ''' this row through it via their relations.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property WorkProcess_Id() As Integer
            Get
                ' A DBNull here throws InvalidCastException directly, with no
                ' StrongTypingException wrapper.
                Return CType(Me(Me.tableWorkProcess.WorkProcess_IdColumn),Integer)
            End Get
            Set
                Me(Me.tableWorkProcess.WorkProcess_IdColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Tests StartDateTime for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsStartDateTimeNull() As Boolean
            Return Me.IsNull(Me.tableWorkProcess.StartDateTimeColumn)
        End Function

        ''' <summary>
        ''' Sets StartDateTime to DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetStartDateTimeNull()
            Me(Me.tableWorkProcess.StartDateTimeColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Tests EndDateTime for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsEndDateTimeNull() As Boolean
            Return Me.IsNull(Me.tableWorkProcess.EndDateTimeColumn)
        End Function

        ''' <summary>
        ''' Sets EndDateTime to DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetEndDateTimeNull()
            Me(Me.tableWorkProcess.EndDateTimeColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The harvest entries of this work process, through "WorkProcess_HarvestType". The result
        ''' is 0 rows when the relation name is not in the table.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function GetHarvestTypeRows() As HarvestTypeRow()
            If (Me.Table.ChildRelations("WorkProcess_HarvestType") Is Nothing) Then
                Return New HarvestTypeRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("WorkProcess_HarvestType")),HarvestTypeRow())
            End If
        End Function

        ''' <summary>
        ''' The fertilization entries of this work process, through "WorkProcess_FertilizationType".
        ''' A work process can have harvest and fertilization children side by side.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function GetFertilizationTypeRows() As FertilizationTypeRow()
            ' Looks the relation up by name. Nothing leads to the empty array on the next line.
            If (Me.Table.ChildRelations("WorkProcess_FertilizationType") Is Nothing) Then
                Return New FertilizationTypeRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("WorkProcess_FertilizationType")),FertilizationTypeRow())
            End If
        End Function

    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class WorkProcessRowChangeEvent
        Inherits Global.System.EventArgs

        ''' <summary>
        ''' The WorkProcess row the event reports.
        ''' </summary>
        Private eventRow As WorkProcessRow

        Private eventAction As Global.System.Data.DataRowAction

        ''' <summary>
        ''' Stores both arguments as given.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As WorkProcessRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As WorkProcessRow
            Get
                Return Me.eventRow
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class PolygonRowChangeEvent
        Inherits Global.System.EventArgs

        ''' <summary>
        ''' The Polygon row the event concerns, fixed at construction.
        ''' </summary>
        Private eventRow As PolygonRow

        ''' <summary>
        ''' The DataRowAction describing the change to the polygon row.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction

        ''' <summary>
        ''' Keeps row and action; it adds no checks or behaviour.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As PolygonRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        ''' <summary>
        ''' Returns the polygon row given to the constructor.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As PolygonRow
            Get
                Return Me.eventRow
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class ExteriorRow
        ''' <summary>
        ''' The Polygon_Id link column of an Exterior row, read through tableExterior. A DBNull link
        ''' throws StrongTypingException.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Polygon_Id() As Integer
            Get
                Try 
                    ' A cell that is DBNull fails the Integer conversion, and the Catch turns that
                    ' into the typed exception.
                    Return CType(Me(Me.tableExterior.Polygon_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte Polygon_Id in Tabelle Exterior ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableExterior.Polygon_IdColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Parent polygon through "Polygon_Exterior"; it is Nothing when no polygon matches.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property PolygonRow() As PolygonRow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("Polygon_Exterior")),PolygonRow)
            End Get
            Set
                ' SetParentRow writes the polygon's key into Polygon_Id, so the two properties
                ' stay in step.
                Me.SetParentRow(value, Me.Table.ParentRelations("Polygon_Exterior"))
            End Set
        End Property

        ''' <summary>
        ''' Tests Polygon_Id for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsPolygon_IdNull() As Boolean
            Return Me.IsNull(Me.tableExterior.Polygon_IdColumn)
        End Function

        ''' <summary>
        ''' Unlinks the exterior from its polygon.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetPolygon_IdNull()
            Me(Me.tableExterior.Polygon_IdColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The rings of this exterior, through "Exterior_LinearRing". The array is empty when the
        ''' relation name is missing.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function GetLinearRingRows() As LinearRingRow()
            ' A missing relation name yields Nothing and the method returns 0 rings, not an error.
            If (Me.Table.ChildRelations("Exterior_LinearRing") Is Nothing) Then
                Return New LinearRingRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("Exterior_LinearRing")),LinearRingRow())
            End If
        End Function

    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class ExteriorRowChangeEvent
        Inherits Global.System.EventArgs

        ''' <summary>
        ''' The Exterior row the event reports.
        ''' </summary>
        Private eventRow As ExteriorRow

        Private eventAction As Global.System.Data.DataRowAction

        ''' <summary>
        ''' Stores row and action unchecked.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As ExteriorRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As ExteriorRow
            Get
                Return Me.eventRow
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class LinearRingRow
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' The owning LinearRingDataTable.
        ''' </summary>
        Private tableLinearRing As LinearRingDataTable

        ''' <summary>
        ''' Friend constructor binding the row to the builder's table.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableLinearRing = CType(Me.Table,LinearRingDataTable)
        End Sub

        ''' <summary>
        ''' The ring's own id, without Try, so a DBNull surfaces as InvalidCastException.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property LinearRing_Id() As Integer
            Get
                Return CType(Me(Me.tableLinearRing.LinearRing_IdColumn),Integer)
            End Get
            Set
                Me(Me.tableLinearRing.LinearRing_IdColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The link to the Exterior row, guarded by Try.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Exterior_Id() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableLinearRing.Exterior_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte Exterior_Id in Tabelle LinearRing ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableLinearRing.Exterior_IdColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Parent exterior through "Exterior_LinearRing". Following it and then
        ''' ExteriorRow.PolygonRow goes from a ring up to its polygon.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property ExteriorRow() As ExteriorRow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("Exterior_LinearRing")),ExteriorRow)
            End Get
            Set
                ' The setter copies the exterior's key values into this ring's related columns.
                Me.SetParentRow(value, Me.Table.ParentRelations("Exterior_LinearRing"))
            End Set
        End Property

        ''' <summary>
        ''' Tests Exterior_Id for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsExterior_IdNull() As Boolean
            Return Me.IsNull(Me.tableLinearRing.Exterior_IdColumn)
        End Function

        ''' <summary>
        ''' Writes DBNull into Exterior_Id.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetExterior_IdNull()
            Me(Me.tableLinearRing.Exterior_IdColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The coordinate rows of this ring, through "LinearRing_Coordinates".
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function GetCoordinatesRows() As CoordinatesRow()
            If (Me.Table.ChildRelations("LinearRing_Coordinates") Is Nothing) Then
                ' Zero-length array when the relation is unknown. Callers cannot tell that case
                ' from a ring without coordinates.
                Return New CoordinatesRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("LinearRing_Coordinates")),CoordinatesRow())
            End If
        End Function

    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class LinearRingRowChangeEvent
        Inherits Global.System.EventArgs

        ''' <summary>
        ''' The LinearRing row the event reports.
        ''' </summary>
        Private eventRow As LinearRingRow

        Private eventAction As Global.System.Data.DataRowAction

        ''' <summary>
        ''' Holds row and action as passed.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As LinearRingRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As LinearRingRow
            Get
                Return Me.eventRow
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class CoordinatesRow
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' The owning CoordinatesDataTable, cached for the accessors.
        ''' </summary>
        Private tableCoordinates As CoordinatesDataTable

        ''' <summary>
        ''' Friend constructor; the cast that follows needs a CoordinatesDataTable.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableCoordinates = CType(Me.Table,CoordinatesDataTable)
        End Sub

        ''' <summary>
        ''' The cs column as text, a DBNull here throws StrongTypingException.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property cs() As String
            Get
                Try 
                    Return CType(Me(Me.tableCoordinates.csColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte cs in Tabelle Coordinates ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableCoordinates.csColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The coordinate list of the ring as one String. Splitting it into points is left to the
        ''' caller.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Coordinates_Text() As String
            Get
                Try 
                    ' DBNull fails the String conversion, and the Catch reports it with column and
                    ' table.
                    Return CType(Me(Me.tableCoordinates.Coordinates_TextColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte Coordinates_Text in Tabelle Coordinates ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableCoordinates.Coordinates_TextColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The link to the owning LinearRing row.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property LinearRing_Id() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableCoordinates.LinearRing_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte LinearRing_Id in Tabelle Coordinates ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableCoordinates.LinearRing_IdColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Parent ring through "LinearRing_Coordinates". Chaining LinearRingRow, ExteriorRow and
        ''' PolygonRow climbs from the coordinates to the polygon in three steps, each of which can
        ''' be Nothing.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property LinearRingRow() As LinearRingRow
            Get
                ' Returns Nothing when no ring matches this row's link.
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("LinearRing_Coordinates")),LinearRingRow)
            End Get
            Set
                Me.SetParentRow(value, Me.Table.ParentRelations("LinearRing_Coordinates"))
            End Set
        End Property

        ''' <summary>
        ''' Tests cs for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IscsNull() As Boolean
            Return Me.IsNull(Me.tableCoordinates.csColumn)
        End Function

        ''' <summary>
        ''' Sets cs to DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetcsNull()
            Me(Me.tableCoordinates.csColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Tests the coordinate text for DBNull before the getter is used.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsCoordinates_TextNull() As Boolean
            Return Me.IsNull(Me.tableCoordinates.Coordinates_TextColumn)
        End Function

        ''' <summary>
        ''' Clears the coordinate text.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetCoordinates_TextNull()
            Me(Me.tableCoordinates.Coordinates_TextColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Detects coordinates with no ring link.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsLinearRing_IdNull() As Boolean
            Return Me.IsNull(Me.tableCoordinates.LinearRing_IdColumn)
        End Function

        ''' <summary>
        ''' Removes the ring link from the coordinates row.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetLinearRing_IdNull()
            Me(Me.tableCoordinates.LinearRing_IdColumn) = Global.System.Convert.DBNull
        End Sub

    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class CoordinatesRowChangeEvent
        Inherits Global.System.EventArgs

        ''' <summary>
        ''' The Coordinates row the event reports.
        ''' </summary>
        Private eventRow As CoordinatesRow

        Private eventAction As Global.System.Data.DataRowAction

        ''' <summary>
        ''' Stores row and action without checks.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As CoordinatesRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As CoordinatesRow
            Get
                Return Me.eventRow
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class RecipientRow
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' The owning RecipientDataTable. This row class has no relation accessors; its two columns
        ''' stand alone.
        ''' </summary>
        Private tableRecipient As RecipientDataTable

        ''' <summary>
        ''' Friend constructor binding the row to the builder's table.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableRecipient = CType(Me.Table,RecipientDataTable)
        End Sub

        ''' <summary>
        ''' The title column as text; a DBNull here throws on read.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property title() As String
            Get
                Try 
                    Return CType(Me(Me.tableRecipient.titleColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte title in Tabelle Recipient ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipient.titleColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The id column as text, not an Integer key, and guarded by Try like other optional text
        ''' columns.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property id() As String
            Get
                Try 
                    Return CType(Me(Me.tableRecipient.idColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte id in Tabelle Recipient ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipient.idColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Tests title for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IstitleNull() As Boolean
            Return Me.IsNull(Me.tableRecipient.titleColumn)
        End Function

        ''' <summary>
        ''' Writes DBNull into title.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SettitleNull()
            Me(Me.tableRecipient.titleColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Tests id for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsidNull() As Boolean
            Return Me.IsNull(Me.tableRecipient.idColumn)
        End Function

        ''' <summary>
        ''' Clears id by writing DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetidNull()
            Me(Me.tableRecipient.idColumn) = Global.System.Convert.DBNull
        End Sub

    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class RecipientRowChangeEvent
        Inherits Global.System.EventArgs

        ''' <summary>
        ''' The Recipient row the event reports.
        ''' </summary>
        Private eventRow As RecipientRow

        Private eventAction As Global.System.Data.DataRowAction

        ''' <summary>
        ''' Keeps row and action as passed.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As RecipientRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As RecipientRow
            Get
                Return Me.eventRow
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class FarmRow
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' The owning FarmDataTable, cast once.
        ''' </summary>
        Private tableFarm As FarmDataTable

        ''' <summary>
        ''' Assembly-internal constructor; the builder's table must be a FarmDataTable.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableFarm = CType(Me.Table,FarmDataTable)
        End Sub

        ''' <summary>
        ''' The farm title as text; check IstitleNull before reading where it may be missing.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property title() As String
            Get
                Try 
                    Return CType(Me(Me.tableFarm.titleColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte title in Tabelle Farm ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableFarm.titleColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The text id of the farm. It is separate from the Integer Farm_Id below, which the
        ''' Farm_Address relation works with.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property id() As String
            Get
                Try 
                    Return CType(Me(Me.tableFarm.idColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte id in Tabelle Farm ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableFarm.idColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The farm number as String, so leading zeros are kept; a DBNull throws
        ''' StrongTypingException.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property FarmNumber() As String
            Get
                Try 
                    Return CType(Me(Me.tableFarm.FarmNumberColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte FarmNumber in Tabelle Farm ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableFarm.FarmNumberColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The row's own Integer id, read without Try, so a DBNull gives a plain
        ''' InvalidCastException.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Farm_Id() As Integer
            Get
                Return CType(Me(Me.tableFarm.Farm_IdColumn),Integer)
            End Get
            Set
                Me(Me.tableFarm.Farm_IdColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Tests title for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IstitleNull() As Boolean
            Return Me.IsNull(Me.tableFarm.titleColumn)
        End Function

        ''' <summary>
        ''' Sets title to DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SettitleNull()
            Me(Me.tableFarm.titleColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Tests the text id for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsidNull() As Boolean
            Return Me.IsNull(Me.tableFarm.idColumn)
        End Function

        ''' <summary>
        ''' Clears the text id.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetidNull()
            Me(Me.tableFarm.idColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Tests FarmNumber for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsFarmNumberNull() As Boolean
            Return Me.IsNull(Me.tableFarm.FarmNumberColumn)
        End Function

        ''' <summary>
        ''' Clears FarmNumber.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetFarmNumberNull()
            Me(Me.tableFarm.FarmNumberColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The addresses of this farm, through "Farm_Address". The result is 0 rows when that
        ''' relation is not in the table.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function GetAddressRows() As AddressRow()
            If (Me.Table.ChildRelations("Farm_Address") Is Nothing) Then
                Return New AddressRow(-1) {}
            Else
                ' The CType needs an array of AddressRow; any other element type throws
                ' InvalidCastException.
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("Farm_Address")),AddressRow())
            End If
        End Function

    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class FarmRowChangeEvent
        Inherits Global.System.EventArgs

        ''' <summary>
        ''' The Farm row the event reports.
        ''' </summary>
        Private eventRow As FarmRow

        Private eventAction As Global.System.Data.DataRowAction

        ''' <summary>
        ''' Stores row and action unchecked.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As FarmRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As FarmRow
            Get
                Return Me.eventRow
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class AddressRow
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' The owning AddressDataTable, used by all nine column accessors.
        ''' </summary>
        Private tableAddress As AddressDataTable

        ''' <summary>
        ''' Friend constructor; it casts the builder's table once.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableAddress = CType(Me.Table,AddressDataTable)
        End Sub

        ''' <summary>
        ''' Surname or name as text; every text column of an address is optional and throws
        ''' StrongTypingException on DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Name() As String
            Get
                Try 
                    Return CType(Me(Me.tableAddress.NameColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte Name in Tabelle Address ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAddress.NameColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' First name as text.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property FirstName() As String
            Get
                Try 
                    Return CType(Me(Me.tableAddress.FirstNameColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte FirstName in Tabelle Address ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAddress.FirstNameColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' City name as text.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property City() As String
            Get
                Try 
                    Return CType(Me(Me.tableAddress.CityColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte City in Tabelle Address ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAddress.CityColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' City code as String, so codes with leading zeros are not altered.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property CityCode() As String
            Get
                Try 
                    Return CType(Me(Me.tableAddress.CityCodeColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte CityCode in Tabelle Address ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAddress.CityCodeColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' County code as text.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property CountyCode() As String
            Get
                Try 
                    Return CType(Me(Me.tableAddress.CountyCodeColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte CountyCode in Tabelle Address ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAddress.CountyCodeColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The CrossStreet column as text.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property CrossStreet() As String
            Get
                Try 
                    Return CType(Me(Me.tableAddress.CrossStreetColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte CrossStreet in Tabelle Address ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAddress.CrossStreetColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The Landkreis column as text, kept beside CountyCode as a separate field.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Landkreis() As String
            Get
                Try 
                    Return CType(Me(Me.tableAddress.LandkreisColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte Landkreis in Tabelle Address ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAddress.LandkreisColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The federal state as free text.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property FederalState() As String
            Get
                Try 
                    Return CType(Me(Me.tableAddress.FederalStateColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte FederalState in Tabelle Address ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAddress.FederalStateColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The link to the owning Farm row, guarded by Try unlike FarmRow's own Farm_Id.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Farm_Id() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableAddress.Farm_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte Farm_Id in Tabelle Address ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableAddress.Farm_IdColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Parent farm through "Farm_Address", the name FarmRow.GetAddressRows also uses.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property FarmRow() As FarmRow
            Get
                ' Returns Nothing for an address whose link matches no farm.
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("Farm_Address")),FarmRow)
            End Get
            Set
                Me.SetParentRow(value, Me.Table.ParentRelations("Farm_Address"))
            End Set
        End Property

        ''' <summary>
        ''' Tests Name for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsNameNull() As Boolean
            Return Me.IsNull(Me.tableAddress.NameColumn)
        End Function

        ''' <summary>
        ''' Sets Name to DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetNameNull()
            Me(Me.tableAddress.NameColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Tests FirstName for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsFirstNameNull() As Boolean
            Return Me.IsNull(Me.tableAddress.FirstNameColumn)
        End Function

        ''' <summary>
        ''' Sets FirstName to DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetFirstNameNull()
            Me(Me.tableAddress.FirstNameColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Tests City for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsCityNull() As Boolean
            Return Me.IsNull(Me.tableAddress.CityColumn)
        End Function

        ''' <summary>
        ''' Sets City to DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetCityNull()
            Me(Me.tableAddress.CityColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Tests CityCode for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsCityCodeNull() As Boolean
            Return Me.IsNull(Me.tableAddress.CityCodeColumn)
        End Function

        ''' <summary>
        ''' Sets CityCode to DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetCityCodeNull()
            Me(Me.tableAddress.CityCodeColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Tests CountyCode for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsCountyCodeNull() As Boolean
            Return Me.IsNull(Me.tableAddress.CountyCodeColumn)
        End Function

        ''' <summary>
        ''' Sets CountyCode to DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetCountyCodeNull()
            Me(Me.tableAddress.CountyCodeColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Tests CrossStreet for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsCrossStreetNull() As Boolean
            Return Me.IsNull(Me.tableAddress.CrossStreetColumn)
        End Function

        ''' <summary>
        ''' Sets CrossStreet to DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetCrossStreetNull()
            Me(Me.tableAddress.CrossStreetColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Tests Landkreis for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsLandkreisNull() As Boolean
            Return Me.IsNull(Me.tableAddress.LandkreisColumn)
        End Function

        ''' <summary>
        ''' Sets Landkreis to DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetLandkreisNull()
            Me(Me.tableAddress.LandkreisColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Tests FederalState for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsFederalStateNull() As Boolean
            Return Me.IsNull(Me.tableAddress.FederalStateColumn)
        End Function

        ''' <summary>
        ''' Sets FederalState to DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetFederalStateNull()
            Me(Me.tableAddress.FederalStateColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Detects an address with no farm link.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsFarm_IdNull() As Boolean
            Return Me.IsNull(Me.tableAddress.Farm_IdColumn)
        End Function

        ''' <summary>
        ''' Detaches the address from its farm; FarmRow then returns Nothing.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetFarm_IdNull()
            Me(Me.tableAddress.Farm_IdColumn) = Global.System.Convert.DBNull
        End Sub

    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class AddressRowChangeEvent
        Inherits Global.System.EventArgs

        ''' <summary>
        ''' The Address row the event reports.
        ''' </summary>
        Private eventRow As AddressRow

        Private eventAction As Global.System.Data.DataRowAction

        ''' <summary>
        ''' Holds row and action as passed.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As AddressRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As AddressRow
            Get
                Return Me.eventRow
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class FieldRow
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' The owning FieldDataTable, cached for the accessors.
        ''' </summary>
        Private tableField As FieldDataTable

        ''' <summary>
        ''' Friend constructor; a builder from another table type makes the cast below throw.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableField = CType(Me.Table,FieldDataTable)
        End Sub

        ''' <summary>
        ''' The field number as String, guarded against DBNull like every optional text column here.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property NumberOfField() As String
            Get
                Try 
                    Return CType(Me(Me.tableField.NumberOfFieldColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte NumberOfField in Tabelle Field ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableField.NumberOfFieldColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The field name as text.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property NameOfField() As String
            Get
                Try 
                    Return CType(Me(Me.tableField.NameOfFieldColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte NameOfField in Tabelle Field ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableField.NameOfFieldColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The Ackerzahl column, held as String although it reads like a number. A caller needing a
        ''' number must parse it.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Ackerzahl() As String
            Get
                Try 
                    Return CType(Me(Me.tableField.AckerzahlColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte Ackerzahl in Tabelle Field ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableField.AckerzahlColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The distance between farm and field as text, with no unit column beside it in this row.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DistanceFarmField() As String
            Get
                Try 
                    Return CType(Me(Me.tableField.DistanceFarmFieldColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte DistanceFarmField in Tabelle Field ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableField.DistanceFarmFieldColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The type column as free text.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property type() As String
            Get
                Try 
                    Return CType(Me(Me.tableField.typeColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte type in Tabelle Field ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableField.typeColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The text id of the field. It is distinct from the Integer Field_Id that the child
        ''' relations use.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property id() As String
            Get
                Try 
                    Return CType(Me(Me.tableField.idColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte id in Tabelle Field ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableField.idColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The row's own Integer id, read without Try, so a DBNull surfaces as
        ''' InvalidCastException.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Field_Id() As Integer
            Get
                Return CType(Me(Me.tableField.Field_IdColumn),Integer)
            End Get
            Set
                Me(Me.tableField.Field_IdColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Tests NumberOfField for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsNumberOfFieldNull() As Boolean
            Return Me.IsNull(Me.tableField.NumberOfFieldColumn)
        End Function

        ''' <summary>
        ''' Sets NumberOfField to DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetNumberOfFieldNull()
            Me(Me.tableField.NumberOfFieldColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Tests NameOfField for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsNameOfFieldNull() As Boolean
            Return Me.IsNull(Me.tableField.NameOfFieldColumn)
        End Function

        ''' <summary>
        ''' Sets NameOfField to DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetNameOfFieldNull()
            Me(Me.tableField.NameOfFieldColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Tests Ackerzahl for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsAckerzahlNull() As Boolean
            Return Me.IsNull(Me.tableField.AckerzahlColumn)
        End Function

        ''' <summary>
        ''' Sets Ackerzahl to DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetAckerzahlNull()
            Me(Me.tableField.AckerzahlColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Tests DistanceFarmField for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsDistanceFarmFieldNull() As Boolean
            Return Me.IsNull(Me.tableField.DistanceFarmFieldColumn)
        End Function

        ''' <summary>
        ''' Sets DistanceFarmField to DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetDistanceFarmFieldNull()
            Me(Me.tableField.DistanceFarmFieldColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Tests type for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IstypeNull() As Boolean
            Return Me.IsNull(Me.tableField.typeColumn)
        End Function

        ''' <summary>
        ''' Sets type to DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SettypeNull()
            Me(Me.tableField.typeColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Tests the text id for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsidNull() As Boolean
            Return Me.IsNull(Me.tableField.idColumn)
        End Function

        ''' <summary>
        ''' Clears the text id.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetidNull()
            Me(Me.tableField.idColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The area rows of this field, through "Field_Area". The array is empty when the relation
        ''' name is missing or the field has no area.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function GetAreaRows() As AreaRow()
            If (Me.Table.ChildRelations("Field_Area") Is Nothing) Then
                Return New AreaRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("Field_Area")),AreaRow())
            End If
        End Function

        ''' <summary>
        ''' The spatial data of this field, through "Field_SpatialData". The geometry continues
        ''' below it through Polygon, Exterior, LinearRing and Coordinates.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function GetSpatialDataRows() As SpatialDataRow()
            ' A missing relation name gives Nothing here, and the next line returns 0 rows.
            If (Me.Table.ChildRelations("Field_SpatialData") Is Nothing) Then
                Return New SpatialDataRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("Field_SpatialData")),SpatialDataRow())
            End If
        End Function

    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class FieldRowChangeEvent
        Inherits Global.System.EventArgs

        ''' <summary>
        ''' The Field row the event reports.
        ''' </summary>
        Private eventRow As FieldRow

        Private eventAction As Global.System.Data.DataRowAction

        ''' <summary>
        ''' Stores row and action unchecked.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As FieldRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As FieldRow
            Get
                Return Me.eventRow
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class AreaRow
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' The owning AreaDataTable.
        ''' </summary>
        Private tableArea As AreaDataTable

        ''' <summary>
        ''' Friend constructor; it binds the row and caches its table.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableArea = CType(Me.Table,AreaDataTable)
        End Sub

        ''' <summary>
        ''' The unit of the area as text. The value and its unit are separate columns.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property uom() As String
            Get
                Try 
                    Return CType(Me(Me.tableArea.uomColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte uom in Tabelle Area ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableArea.uomColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The area value as String; parse it before doing any arithmetic.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Area_Text() As String
            Get
                Try 
                    Return CType(Me(Me.tableArea.Area_TextColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte Area_Text in Tabelle Area ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableArea.Area_TextColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The link to the owning Field row, guarded by Try.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Field_Id() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableArea.Field_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte Field_Id in Tabelle Area ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableArea.Field_IdColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Parent field through "Field_Area"; it is Nothing when no field matches.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property FieldRow() As FieldRow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("Field_Area")),FieldRow)
            End Get
            Set
                ' The setter copies the field's key values into this row's related columns.
                Me.SetParentRow(value, Me.Table.ParentRelations("Field_Area"))
            End Set
        End Property

        ''' <summary>
        ''' Tests the unit for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsuomNull() As Boolean
            Return Me.IsNull(Me.tableArea.uomColumn)
        End Function

        ''' <summary>
        ''' Sets the unit to DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetuomNull()
            Me(Me.tableArea.uomColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Tests the area text for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsArea_TextNull() As Boolean
            Return Me.IsNull(Me.tableArea.Area_TextColumn)
        End Function

        ''' <summary>
        ''' Clears the area text.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetArea_TextNull()
            Me(Me.tableArea.Area_TextColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Detects an area row with no field link.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsField_IdNull() As Boolean
            Return Me.IsNull(Me.tableArea.Field_IdColumn)
        End Function

        ''' <summary>
        ''' Removes the field link from the area row.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetField_IdNull()
            Me(Me.tableArea.Field_IdColumn) = Global.System.Convert.DBNull
        End Sub

    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class AreaRowChangeEvent
        Inherits Global.System.EventArgs

        ''' <summary>
        ''' The Area row the event reports.
        ''' </summary>
        Private eventRow As AreaRow

        Private eventAction As Global.System.Data.DataRowAction

        ''' <summary>
        ''' Holds row and action as passed.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As AreaRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As AreaRow
            Get
                Return Me.eventRow
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class SpatialDataRow
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' The owning SpatialDataDataTable.
        ''' </summary>
        Private tableSpatialData As SpatialDataDataTable

        ''' <summary>
        ''' Friend constructor binding the row to the builder's table.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableSpatialData = CType(Me.Table,SpatialDataDataTable)
        End Sub

        ''' <summary>
        ''' The row's own id, read without Try: a DBNull here throws InvalidCastException directly.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property SpatialData_Id() As Integer
            Get
                Return CType(Me(Me.tableSpatialData.SpatialData_IdColumn),Integer)
            End Get
            Set
                Me(Me.tableSpatialData.SpatialData_IdColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The link to the owning Field row.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Field_Id() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableSpatialData.Field_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte Field_Id in Tabelle SpatialData ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableSpatialData.Field_IdColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Parent field through "Field_SpatialData", the same name FieldRow.GetSpatialDataRows uses
        ''' from above.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property FieldRow() As FieldRow
            Get
                ' Returns Nothing when no field matches this row's link.
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("Field_SpatialData")),FieldRow)
            End Get
            Set
                Me.SetParentRow(value, Me.Table.ParentRelations("Field_SpatialData"))
            End Set
        End Property

        ''' <summary>
        ''' Tests Field_Id for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsField_IdNull() As Boolean
            Return Me.IsNull(Me.tableSpatialData.Field_IdColumn)
        End Function

        ''' <summary>
        ''' Detaches the spatial data from its field.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetField_IdNull()
            Me(Me.tableSpatialData.Field_IdColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The polygons of this spatial data, through "SpatialData_Polygon". This is the step
        ''' between Field and the Exterior rings.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function GetPolygonRows() As PolygonRow()
            ' Same by-name lookup as the other child methods; an unknown name returns the empty
            ' array.
            If (Me.Table.ChildRelations("SpatialData_Polygon") Is Nothing) Then
                Return New PolygonRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("SpatialData_Polygon")),PolygonRow())
            End If
        End Function

    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class SpatialDataRowChangeEvent
        Inherits Global.System.EventArgs

        ''' <summary>
        ''' The SpatialData row the event reports.
        ''' </summary>
        Private eventRow As SpatialDataRow

        Private eventAction As Global.System.Data.DataRowAction

        ''' <summary>
        ''' Stores row and action unchecked.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As SpatialDataRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As SpatialDataRow
            Get
                Return Me.eventRow
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class MoistureRow
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' The owning MoistureDataTable, the third child table under PrimaryProduct.
        ''' </summary>
        Private tableMoisture As MoistureDataTable

        ''' <summary>
        ''' Friend constructor; it casts the builder's table once.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableMoisture = CType(Me.Table,MoistureDataTable)
        End Sub

        ''' <summary>
        ''' The moisture unit as text.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property uom() As String
            Get
                Try 
                    Return CType(Me(Me.tableMoisture.uomColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte uom in Tabelle Moisture ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMoisture.uomColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The moisture value as String, with the same parsing need as the quantity texts.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Moisture_Text() As String
            Get
                Try 
                    Return CType(Me(Me.tableMoisture.Moisture_TextColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte Moisture_Text in Tabelle Moisture ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMoisture.Moisture_TextColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The link to the owning product; the column name is shared with HarvestedQuantity and
        ''' YieldQuantity.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property PrimaryProduct_Id() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableMoisture.PrimaryProduct_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte PrimaryProduct_Id in Tabelle Moisture ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMoisture.PrimaryProduct_IdColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Parent product through "PrimaryProduct_Moisture". Chaining HarvestTypeRow and then
        ''' WorkProcessRow reaches the work process.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property PrimaryProductRow() As PrimaryProductRow
            Get
                ' Returns Nothing when the link matches no product row.
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("PrimaryProduct_Moisture")),PrimaryProductRow)
            End Get
            Set
                Me.SetParentRow(value, Me.Table.ParentRelations("PrimaryProduct_Moisture"))
            End Set
        End Property

        ''' <summary>
        ''' Tests the moisture unit for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsuomNull() As Boolean
            Return Me.IsNull(Me.tableMoisture.uomColumn)
        End Function

        ''' <summary>
        ''' Sets the unit to DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetuomNull()
            Me(Me.tableMoisture.uomColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Tests the moisture text for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsMoisture_TextNull() As Boolean
            Return Me.IsNull(Me.tableMoisture.Moisture_TextColumn)
        End Function

        ''' <summary>
        ''' Clears the moisture text.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetMoisture_TextNull()
            Me(Me.tableMoisture.Moisture_TextColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Detects a moisture row with no product link.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsPrimaryProduct_IdNull() As Boolean
            Return Me.IsNull(Me.tableMoisture.PrimaryProduct_IdColumn)
        End Function

        ''' <summary>
        ''' Removes the product link; the row then drops out of PrimaryProductRow.GetMoistureRows.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetPrimaryProduct_IdNull()
            Me(Me.tableMoisture.PrimaryProduct_IdColumn) = Global.System.Convert.DBNull
        End Sub

    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class MoistureRowChangeEvent
        Inherits Global.System.EventArgs

        ''' <summary>
        ''' The Moisture row the event reports.
        ''' </summary>
        Private eventRow As MoistureRow

        Private eventAction As Global.System.Data.DataRowAction

        ''' <summary>
        ''' Keeps row and action as passed.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As MoistureRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As MoistureRow
            Get
                Return Me.eventRow
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class FertilizationTypeRow
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' The owning FertilizationTypeDataTable, the parent of Fertilizer, AmountApplied and
        ''' RefFieldFertilization rows.
        ''' </summary>
        Private tableFertilizationType As FertilizationTypeDataTable

        ''' <summary>
        ''' Friend constructor; the next line casts the builder's table.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableFertilizationType = CType(Me.Table,FertilizationTypeDataTable)
        End Sub

        ''' <summary>
        ''' The row's own id without Try. The three child tables each carry a FertilizationType_Id
        ''' column that refers to it through their relations.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property FertilizationType_Id() As Integer
            Get
                Return CType(Me(Me.tableFertilizationType.FertilizationType_IdColumn),Integer)
            End Get
            Set
                Me(Me.tableFertilizationType.FertilizationType_IdColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The link to the owning WorkProcess row, guarded by Try.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property WorkProcess_Id() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableFertilizationType.WorkProcess_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte WorkProcess_Id in Tabelle FertilizationType ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableFertilizationType.WorkProcess_IdColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Parent work process through "WorkProcess_FertilizationType", the counterpart of
        ''' WorkProcessRow.GetFertilizationTypeRows.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property WorkProcessRow() As WorkProcessRow
            Get
                ' Returns Nothing when no work process matches.
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("WorkProcess_FertilizationType")),WorkProcessRow)
            End Get
            Set
                Me.SetParentRow(value, Me.Table.ParentRelations("WorkProcess_FertilizationType"))
            End Set
        End Property

        ''' <summary>
        ''' Tests WorkProcess_Id for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsWorkProcess_IdNull() As Boolean
            Return Me.IsNull(Me.tableFertilizationType.WorkProcess_IdColumn)
        End Function

        ''' <summary>
        ''' Detaches the entry from its work process.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetWorkProcess_IdNull()
            Me(Me.tableFertilizationType.WorkProcess_IdColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Children through "FertilizationType_RefFieldFertilization", the counterpart of the
        ''' RefFieldHarvest rows under a harvest entry.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function GetRefFieldFertilizationRows() As RefFieldFertilizationRow()
            If (Me.Table.ChildRelations("FertilizationType_RefFieldFertilization") Is Nothing) Then
                Return New RefFieldFertilizationRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("FertilizationType_RefFieldFertilization")),RefFieldFertilizationRow())
            End If
        End Function

        ''' <summary>
        ''' The Fertilizer children of this entry; the array is empty when the relation is unknown.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function GetFertilizerRows() As FertilizerRow()
            If (Me.Table.ChildRelations("FertilizationType_Fertilizer") Is Nothing) Then
                Return New FertilizerRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("FertilizationType_Fertilizer")),FertilizerRow())
            End If
        End Function

        ''' <summary>
        ''' The AmountApplied children. Each of them can have AgentTotal rows of its own below it.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function GetAmountAppliedRows() As AmountAppliedRow()
            ' Looks the relation up by name. A mismatch with the table definition returns 0 rows
            ' silently.
            If (Me.Table.ChildRelations("FertilizationType_AmountApplied") Is Nothing) Then
                Return New AmountAppliedRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("FertilizationType_AmountApplied")),AmountAppliedRow())
            End If
        End Function

    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class FertilizationTypeRowChangeEvent
        Inherits Global.System.EventArgs

        ''' <summary>
        ''' The FertilizationType row the event reports.
        ''' </summary>
        Private eventRow As FertilizationTypeRow

        Private eventAction As Global.System.Data.DataRowAction

        ''' <summary>
        ''' Stores row and action unchecked.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As FertilizationTypeRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As FertilizationTypeRow
            Get
                Return Me.eventRow
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class RefFieldFertilizationRow
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' The owning RefFieldFertilizationDataTable.
        ''' </summary>
        Private tableRefFieldFertilization As RefFieldFertilizationDataTable

        ''' <summary>
        ''' Friend constructor binding the row to the builder's table.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableRefFieldFertilization = CType(Me.Table,RefFieldFertilizationDataTable)
        End Sub

        ''' <summary>
        ''' The idref text; a DBNull here throws StrongTypingException, so check IsidrefNull first.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property idref() As String
            Get
                Try 
                    Return CType(Me(Me.tableRefFieldFertilization.idrefColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte idref in Tabelle RefFieldFertilization ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRefFieldFertilization.idrefColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The link to the owning FertilizationType row.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property FertilizationType_Id() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableRefFieldFertilization.FertilizationType_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Der Wert für Spalte FertilizationType_Id in Tabelle RefFieldFertilization ist DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRefFieldFertilization.FertilizationType_IdColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Parent through "FertilizationType_RefFieldFertilization"; it is Nothing when no
        ''' fertilization entry matches.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property FertilizationTypeRow() As FertilizationTypeRow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("FertilizationType_RefFieldFertilization")),FertilizationTypeRow)
            End Get
            Set
                ' The setter copies the parent's key values into this row's related columns.
                Me.SetParentRow(value, Me.Table.ParentRelations("FertilizationType_RefFieldFertilization"))
            End Set
        End Property

        ''' <summary>
        ''' Tests idref for DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsidrefNull() As Boolean
            Return Me.IsNull(Me.tableRefFieldFertilization.idrefColumn)
        End Function

        ''' <summary>
        ''' Sets idref to DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetidrefNull()
            Me(Me.tableRefFieldFertilization.idrefColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Detects a row with no fertilization link.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsFertilizationType_IdNull() As Boolean
            Return Me.IsNull(Me.tableRefFieldFertilization.FertilizationType_IdColumn)
        End Function

        ''' <summary>
        ''' Removes the link, so FertilizationTypeRow returns Nothing afterwards.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetFertilizationType_IdNull()
            Me(Me.tableRefFieldFertilization.FertilizationType_IdColumn) = Global.System.Convert.DBNull
        End Sub

    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class RefFieldFertilizationRowChangeEvent
        Inherits Global.System.EventArgs

        ''' <summary>
        ''' The RefFieldFertilization row the event reports.
        ''' </summary>
        Private eventRow As RefFieldFertilizationRow

        Private eventAction As Global.System.Data.DataRowAction

        ''' <summary>
        ''' Keeps row and action as passed.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As RefFieldFertilizationRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As RefFieldFertilizationRow
            Get
                Return Me.eventRow
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                ' Returns the action given at construction, unchanged for every handler that reads
                ' it.
                Return Me.eventAction
            End Get
        End Property
    End Class

End Class
