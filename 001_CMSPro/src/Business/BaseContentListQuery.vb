' Provides shared data access to a virtual table whose rows come from a predefined content-list
' query over the Content table. Initialize builds the table definition from an XML string, sets
' the Content table as the FROM source under the alias "Content", and attaches a
' ContentListSqlQuery adapter that uses the connection name from the same XML metadata. Every
' shared method delegates to ContentListQuery.Instance for its definition, adapter and filters.
' String where clauses become SqlFilter objects, with blank text meaning no filter. WhereClause
' arguments become filters through GetFilter. Results come back as ContentListRecord arrays,
' DataTables, XML strings, counts or column statistics.
Imports BaseClasses.Data

Namespace Business

	''' <summary>
	''' This class is a wrapper for the virtual table <see cref="ContentListQuery" />.
	''' </summary>
	''' <remarks>
	''' The data for this table consists of rows retrieved from a
	''' database using a predefined query <see cref="ContentListQuery" />.
	''' Since the underlying result set does not represent a single real table in the database,
	''' this table is virtual. Any changes to the data are <b>not</b> persisted to the database.
	''' </remarks>
	<System.SerializableAttribute()> _
	Public Class BaseContentListQuery
				Inherits BaseClasses.Data.VirtualTable
	
		
		''' <summary>
		''' The XML definition is read when the instance is created, and Initialize parses it. As a
		''' base-class field it is assigned before the constructor body calls Initialize.
		''' </summary>
		Private ReadOnly TableDefinitionString As String = ContentListDefinition.GetXMLString()

		'=== Constructor
		
		Protected Sub New()
							
			'=== Table Initialization
			Initialize
		End Sub
				
		'=== Initialize table
		Protected Overridable Sub Initialize()

			'=== Initialize table from XML table definition string
			Dim metaData As BaseClasses.Data.XmlTableDefinition
			' Initialize runs from the base constructor. An override in a derived class therefore
			' executes before that derived class's own field initializers have run.
			metaData = New BaseClasses.Data.XmlTableDefinition(TableDefinitionString)
			' An empty definition is created first and then filled from the parsed XML. The
			' settings below are applied on top of it afterwards.
			TableDefinition = New BaseClasses.Data.TableDefinition
			metaData.InitializeTableDefinition(TableDefinition)

			'=== Start: Additional table configurations not generated in XML table definition string
			TableDefinition.TableClassName = System.Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.ContentListQuery")
			' The Content table's definition becomes the FROM source of the virtual query. Its
			' alias matches the "Content." prefix in unique column names such as
			' "Content.ContentUnitID".
			TableDefinition.VirtualFromClauseTable = BaseClasses.Data.BaseTable.CreateInstance("CMSPro.Business.ContentTable, App_Code").TableDefinition
			TableDefinition.VirtualFromClauseTableAlias = "Content"
			'=== End: Additional table configurations
			ConnectionName = metaData.GetConnectionName()
			' This tells the base table which record type to build. The ArrayLists returned by
			' GetRecordList can then be converted to ContentListRecord arrays.
			RecordClassName = System.Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.ContentListRecord")

			'=== Initialize table data adapter
			DataAdapter = New CMSPro.Data.ContentListSqlQuery
			' The cast is needed because DataAdapter is typed by the base class. ConnectionName
			' must already be set from the metadata, so this has to follow that assignment.
			CType(DataAdapter, CMSPro.Data.ContentListSqlQuery).ConnectionName = ConnectionName
			' Adapter metadata exists only once the adapter is created, so this must come last.
			TableDefinition.AdapterMetaData = DataAdapter.AdapterMetaData
		end sub
		
			
		''' <summary>
		''' The default filter is created on the first read and cached. Setting Nothing makes the
		''' next read rebuild it through CreateInnerFilter.
		''' </summary>
		Public Overrides Property InnerFilter() As BaseClasses.Data.BaseFilter
			Get
				If MyBase.InnerFilter Is Nothing Then
					MyBase.InnerFilter = CreateInnerFilter
				End If
				Return MyBase.InnerFilter
			End Get
			Set
				MyBase.InnerFilter = value
			End Set
		End Property
		
		Protected Overridable Function CreateInnerFilter() As BaseClasses.Data.BaseFilter
			Dim aCompundFilter As New BaseClasses.Data.CompoundFilter
			Try
				' Adds one condition comparing Content.ContentUnitID for equality with the
				' parameter named "cud". The column is looked up through a newly created
				' ContentListQuery instance rather than Me.
				aCompundFilter.AddFilter(New BaseClasses.Data.ParameterValueFilter(BaseClasses.Data.BaseTable.CreateInstance("CMSPro.Business.ContentListQuery, App_Code").TableDefinition.ColumnList.GetByUniqueName("Content.ContentUnitID"), "cud", BaseClasses.Data.BaseFilter.ComparisonOperator.EqualsTo, False, New BaseClasses.Data.IdentifierAliasInfo("", Nothing)))
			Catch ex As System.Exception
				' Any failure while building the filter, such as the column lookup yielding
				' Nothing, is rethrown as a plain Exception. The message shows the filter
				' expression and the original message.
				Throw New System.Exception("No valid filter expression was created for:" & vbNewLine & vbNewLine & "filter.AddFilter(New BaseClasses.Data.ParameterValueFilter(BaseClasses.Data.BaseTable.CreateInstance(""CMSPro.Business.ContentListQuery, App_Code"").TableDefinition.ColumnList.GetByUniqueName(""Content.ContentUnitID""), ""cud"", BaseClasses.Data.BaseFilter.ComparisonOperator.EqualsTo, False, New BaseClasses.Data.IdentifierAliasInfo("""", Nothing)))" & vbNewLine & vbNewLine & "You may be using a custom function that returns Nothing." & vbNewLine & vbNewLine & ex.Message)
			End Try
			' When the Try succeeds, the compound filter holds exactly that one condition.
			Return aCompundFilter
		End Function
		
		#Region " JOIN "
		'=== Start: Additional joins not generated in XML table definition string

		#End Region
	

		'=== ColumnDefs

		Public ReadOnly Property Body_ContentColumn() As BaseClasses.Data.ClobColumn
			Get
				' Each column accessor reads by position in the definition's column list: 0 is
				' Body, 1 StoryOrder, 2 ContentID and 3 ContentUnitID. Reordering columns in the
				' XML would return the wrong column or fail the cast.
				Return CType(Me.TableDefinition.ColumnList(0), BaseClasses.Data.ClobColumn)
			End Get
		End Property 
					
		''' <summary>
		''' A shared shortcut that returns the same column from ContentListQuery.Instance, so
		''' callers need no instance.
		''' </summary>
		Public Shared ReadOnly Property Body_Content() As BaseClasses.Data.ClobColumn
			Get				
				Return ContentListQuery.Instance.Body_ContentColumn
			End Get
		End Property
		
		Public ReadOnly Property StoryOrder_ContentColumn() As BaseClasses.Data.NumberColumn
			Get
				Return CType(Me.TableDefinition.ColumnList(1), BaseClasses.Data.NumberColumn)
			End Get
		End Property 
					
		Public Shared ReadOnly Property StoryOrder_Content() As BaseClasses.Data.NumberColumn
			Get				
				Return ContentListQuery.Instance.StoryOrder_ContentColumn
			End Get
		End Property
		
		Public ReadOnly Property ContentID_ContentColumn() As BaseClasses.Data.NumberColumn
			Get
				Return CType(Me.TableDefinition.ColumnList(2), BaseClasses.Data.NumberColumn)
			End Get
		End Property 
					
		Public Shared ReadOnly Property ContentID_Content() As BaseClasses.Data.NumberColumn
			Get				
				Return ContentListQuery.Instance.ContentID_ContentColumn
			End Get
		End Property
		
		Public ReadOnly Property ContentUnitID_ContentColumn() As BaseClasses.Data.NumberColumn
			Get
				Return CType(Me.TableDefinition.ColumnList(3), BaseClasses.Data.NumberColumn)
			End Get
		End Property 
					
		Public Shared ReadOnly Property ContentUnitID_Content() As BaseClasses.Data.NumberColumn
			Get				
				Return ContentListQuery.Instance.ContentUnitID_ContentColumn
			End Get
		End Property
		

		'=== GetRecords 

		Public Shared Function GetRecords(ByVal where As String) As ContentListRecord()

      ' Defaults to no ordering, the first page (MIN_PAGE_NUMBER) and the largest batch
      ' (MAX_BATCH_SIZE).
      Return GetRecords(where, Nothing, BaseTable.MIN_PAGE_NUMBER, BaseTable.MAX_BATCH_SIZE)
		End Function

		Public Shared Function GetRecords(ByVal where As String, ByVal orderBy As BaseClasses.Data.OrderBy) As ContentListRecord()

			Return GetRecords(where, orderBy, BaseTable.MIN_PAGE_NUMBER, BaseTable.MAX_BATCH_SIZE)
		End Function

		Public Shared Function GetRecords(ByVal where As String, ByVal orderBy As BaseClasses.Data.OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As ContentListRecord()

			' create the filter from the where string
			Dim aFilter As BaseClasses.Data.SqlFilter = Nothing 
			' Nothing, "" and "   " all leave the filter as Nothing, so every row is queried
			' within the requested page.
			If where IsNot Nothing AndAlso where.Trim <> "" Then
				aFilter = New BaseClasses.Data.SqlFilter(where)
			End If
			
			Dim recList As System.Collections.ArrayList = ContentListQuery.Instance.GetRecordList(aFilter, orderBy, pageIndex, pageSize)
			' ToArray with an element type fails if any item in the list is not a
			' ContentListRecord.
			Dim recAry As ContentListRecord() = CType(recList.ToArray(GetType(ContentListRecord)), ContentListRecord())
			Return recAry

		End Function
		
		''' <summary>
		''' The where argument must not be Nothing here, because where.GetFilter() is called
		''' unconditionally.
		''' </summary>
		Public Shared Function GetRecords(ByVal where As WhereClause, ByVal orderBy As BaseClasses.Data.OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As ContentListRecord()

			Dim recList As System.Collections.ArrayList = ContentListQuery.Instance.GetRecordList(where.GetFilter(), orderBy, pageIndex, pageSize)
			Dim recAry As ContentListRecord() = CType(recList.ToArray(GetType(ContentListRecord)), ContentListRecord())
			Return recAry

		End Function
		
		'=== GetRecordCount 
		
		Public Shared Function GetRecordCount(ByVal where As String) As Integer

			' create the filter from the where string
			Dim aFilter As BaseClasses.Data.SqlFilter = Nothing 
			If where IsNot Nothing AndAlso where.Trim <> "" Then
				aFilter = New BaseClasses.Data.SqlFilter(where)
			End If
			
			' The count is converted with CInt, so a count beyond Integer range would overflow.
			Return CInt(ContentListQuery.Instance.GetRecordListCount(aFilter, Nothing))
		End Function
		
		Public Shared Function GetRecordCount(ByVal where As WhereClause) As Integer

			Return CInt(ContentListQuery.Instance.GetRecordListCount(where.GetFilter(), Nothing))
		End Function
		
		'=== GetRecord 

		Public Overloads Shared Function GetRecord(ByVal where As String) As ContentListRecord

      ' A typed Nothing variable makes the call bind to GetRecord(String, OrderBy) rather than
      ' GetRecord(String, Boolean).
      Dim orderBy As BaseClasses.Data.OrderBy = Nothing
      
      Return GetRecord(where, orderBy)
		End Function

		Public Overloads Shared Function GetRecord(ByVal where As String, ByVal orderBy As BaseClasses.Data.OrderBy) As ContentListRecord

			' create the filter from the where string
			Dim aFilter As BaseClasses.Data.SqlFilter = Nothing 
			If where IsNot Nothing AndAlso where.Trim <> "" Then
				aFilter = New BaseClasses.Data.SqlFilter(where)
			End If
			
			' Asks only for the first page at MIN_BATCH_SIZE. It returns the first record, or
			' Nothing when no row matches.
			Dim recList As System.Collections.ArrayList = ContentListQuery.Instance.GetRecordList(aFilter, orderBy, BaseTable.MIN_PAGE_NUMBER, BaseTable.MIN_BATCH_SIZE)
			Dim recObj As ContentListRecord = Nothing
			If recList.Count > 0 Then
				recObj = CType(recList(0), ContentListRecord)
			End If

			Return recObj
		End Function

		'=== GetValues 

		Public Shared Function GetValues(ByVal col As BaseClasses.Data.BaseColumn, ByVal where As WhereClause, ByVal orderBy As BaseClasses.Data.OrderBy, ByVal maxItems As Integer) As String()

			Dim selection As New BaseClasses.Data.SqlBuilderColumnSelection(False, True)
			selection.AddColumn(col)
			' maxItems serves as the page size of the first page, which caps how many values are
			' returned.
			Dim aValues As String() = ContentListQuery.Instance.GetColumnValues(selection, where.GetFilter(), orderBy, BaseTable.MIN_PAGE_NUMBER, maxItems)			
			Return aValues
		End Function

		'=== GetDataTable 

		Public Shared Function GetDataTable(ByVal where As String) As System.Data.DataTable
			' The DataTable is built from fully loaded records, so it holds at most MAX_BATCH_SIZE
			' rows.
			Dim recs As ContentListRecord() = GetRecords(where)
			Return ContentListQuery.Instance.CreateDataTable(recs, Nothing)
		End Function

		Public Shared Function GetDataTable(ByVal where As String, ByVal orderBy As BaseClasses.Data.OrderBy) As System.Data.DataTable
			Dim recs As ContentListRecord() = GetRecords(where, orderBy)
			Return ContentListQuery.Instance.CreateDataTable(recs, Nothing)
		End Function

		Public Shared Function GetDataTable(ByVal where As String, ByVal orderBy As BaseClasses.Data.OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As System.Data.DataTable
			Dim recs As ContentListRecord() = GetRecords(where, orderBy, pageIndex, pageSize)
			Return ContentListQuery.Instance.CreateDataTable(recs, Nothing)
		End Function

		'=== Delete Records
		Public Shared Sub DeleteRecords(ByVal where As String)
			' For a String, comparing with Nothing in VB means comparing with "". Nothing, "" and
			' whitespace therefore all return without calling DeleteRecordList.
			If where = Nothing OrElse where.Trim = "" Then
				Return
			End If

			' create the filter from the where string
			Dim aFilter As BaseClasses.Data.SqlFilter
			
			aFilter = New BaseClasses.Data.SqlFilter(where)
			ContentListQuery.Instance.DeleteRecordList(aFilter)

		End Sub

		'=== Export: exports whole table to XML string
		Public Shared Function [Export](ByVal where As String) As String
			' create the filter from the where string
			Dim aFilter As BaseClasses.Data.SqlFilter = Nothing 
			If where IsNot Nothing AndAlso where.Trim <> "" Then
				aFilter = New BaseClasses.Data.SqlFilter(where)
			End If
			
			' A Nothing filter exports every row.
			Return ContentListQuery.Instance.ExportRecordData(aFilter)
		End Function
		Public Shared Function [Export](ByVal where As WhereClause) As String
			Dim anExportableFilter As BaseClasses.Data.BaseFilter = Nothing
			' Unlike the other WhereClause overloads, this one accepts Nothing and exports without
			' a filter.
			If where IsNot Nothing Then
				anExportableFilter = where.GetFilter()
			End If
			Return ContentListQuery.Instance.ExportRecordData(anExportableFilter)
		End Function

		'=== Get ColumnStatistics

		''' <summary> Returns Sum the specified column for all rows in the view</summary>
		''' <returns>Sum the specified column for all rows in the view</returns>
		Public Shared Function GetSum(ByVal col As BaseClasses.Data.BaseColumn, ByVal where As WhereClause, ByVal orderBy As BaseClasses.Data.OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String
			' Paging arguments pass straight through, so the sum covers only the selected page of
			' rows. The result is returned as a string.
			Dim selection As New BaseClasses.Data.SqlBuilderColumnSelection(False, False)
			selection.AddColumn(col, BaseClasses.Data.SqlBuilderColumnOperation.OperationType.Sum)
			Dim resultValue As String = ContentListQuery.Instance.GetColumnStatistics(selection, where.GetFilter(), orderBy, pageIndex, pageSize)
			Return resultValue
		End Function

		''' <summary> Counts the non blank values in the specified column for all rows in the view</summary>
		''' <returns> Counts the non blank values in the specified column for all rows in the view</returns>
		Public Shared Function GetCount(ByVal col As BaseClasses.Data.BaseColumn, ByVal where As WhereClause, ByVal orderBy As BaseClasses.Data.OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String
			Dim selection As New BaseClasses.Data.SqlBuilderColumnSelection(False, False)
			selection.AddColumn(col, BaseClasses.Data.SqlBuilderColumnOperation.OperationType.Count)
			' This works like GetSum but applies a Count operation to the column.
			Dim resultValue As String = ContentListQuery.Instance.GetColumnStatistics(selection, where.GetFilter(), orderBy, pageIndex, pageSize)
			Return resultValue
		End Function

		'=== ColumnList
		
		Public Shared Function GetColumns() As BaseClasses.Data.BaseColumn()
			' Returns the definition's columns in their positional order, the same order the
			' column accessors rely on.
			Return ContentListQuery.Instance.TableDefinition.Columns
		End Function

		Public Shared Function GetColumnList() As BaseClasses.Data.ColumnList
			Return ContentListQuery.Instance.TableDefinition.ColumnList
		End Function

		'=== CreateNewRecord
		Public Shared Function [CreateNewRecord]() As BaseClasses.IRecord
			' Record creation is left entirely to the instance.
			Return ContentListQuery.Instance.CreateRecord()
		End Function
		
		Public Shared Function [CreateNewRecord](ByVal tempId As String) As BaseClasses.IRecord
			Return ContentListQuery.Instance.CreateRecord(tempId)
		End Function
		
		Public Shared Function isReadOnlyColumn(ByVal columnName As String) As Boolean

			Dim col As BaseClasses.Data.BaseColumn =  GetColumn(columnName)

			' A column name that is not found is reported as read-only.
			If Not IsNothing(col) Then
				Return col.IsValuesReadOnly 
			Else
				Return True
			End If

		End Function

		Public Shared Function GetColumn(ByVal uniqueColumnName As String) As BaseClasses.Data.BaseColumn

			' Looks up a column by its unique name, for example "Content.ContentUnitID".
			Dim col As BaseClasses.Data.BaseColumn = ContentListQuery.Instance.TableDefinition.ColumnList.GetByUniqueName(uniqueColumnName)
			Return col
		End Function


			
		'=== Delete Record
		
		Public Overloads Shared Sub DeleteRecord(ByVal kv As BaseClasses.Data.KeyValue)
            ContentListQuery.Instance.DeleteOneRecord(kv)
        End Sub

		Public Overloads Shared Function DoesRecordExist(ByVal kv As BaseClasses.Data.KeyValue) As Boolean

			' A database error from GetRecord is passed on; any other exception makes this return False.
			Dim doesExist As Boolean = True
			Try 
				' A read-only copy is fetched only to test whether it exists, and the result is
				' discarded.
				GetRecord(kv, False)
			Catch ex As System.Data.Common.DbException
				Throw
			Catch 
				doesExist = False
			End Try
			Return doesExist

		End Function

				
		'=== GetRecord 
		
		Public Overloads Shared Function GetRecord(ByVal id As String, ByVal bMutable As Boolean) As ContentListRecord
			' Whether the returned record can be changed is decided by bMutable and passed through
			' to GetRecordData.
			Return CType(ContentListQuery.Instance.GetRecordData(id, bMutable), ContentListRecord)
		End Function
		
			
		'=== GetRecord 
		
		Public Overloads Shared Function GetRecord(ByVal id As BaseClasses.Data.KeyValue, ByVal bMutable As Boolean) As ContentListRecord
			Return CType(ContentListQuery.Instance.GetRecordData(id, bMutable), ContentListRecord)
		End Function
				
		'=== Get PrimaryKey ColumnList
		
		Public Shared Function GetPrimaryKeyColumns() As BaseClasses.Data.ColumnList
			' Returns Nothing when the definition has no primary key.
			If IsNothing(ContentListQuery.Instance.TableDefinition.PrimaryKey) Then
				Return Nothing
			Else
				Return CType(ContentListQuery.Instance.TableDefinition.PrimaryKey, BaseClasses.Data.BaseKey).Columns
			End If
		End Function

		Public Shared Function GetKeyValue(ByVal key As Object) As BaseClasses.Data.KeyValue
			Dim aKeyValue As BaseClasses.Data.KeyValue = Nothing
			
			If Not IsNothing(ContentListQuery.Instance.TableDefinition.PrimaryKey) Then
				Dim isCompositeKey As Boolean = False
				isCompositeKey = CType(ContentListQuery.Instance.TableDefinition.PrimaryKey, BaseClasses.Data.BaseKey).IsCompositeKey
				' The array path applies only to composite keys. For columns A and B with key
				' {"5","7"}, A gets "5" and B gets "7". An array shorter than the column list
				' makes GetValue throw, and extra elements are ignored. Every other key is cast to
				' String and parsed.
				If isCompositeKey AndAlso key.GetType().IsArray Then
					aKeyValue = new BaseClasses.Data.KeyValue
					'Composite keys are expected to be passed in an array
					Dim pkValues As String = ""
					
					Dim pkList As System.Array = CType(key, System.Array)
					If Not IsNothing(pkList) Then
						Dim pkValuesLen As Integer = pkList.Length
						Dim pkIdx As Integer = 0
						For Each pkCol As BaseClasses.Data.BaseColumn In CType(ContentListQuery.Instance.TableDefinition.PrimaryKey, BaseClasses.Data.BaseKey).Columns
							
							Dim pkVal As String = CType(pkList.GetValue(pkIdx), String)
							' Virtual tables name key elements by UniqueName and other tables by
							' InternalName.
							If ContentListQuery.Instance.TableDefinition.TableType =  BaseClasses.Data.TableDefinition.TableTypes.Virtual Then
								aKeyValue.AddElement(pkCol.UniqueName, pkVal)
							Else	
								aKeyValue.AddElement(pkCol.InternalName, pkVal)
							End If
							pkIdx = pkIdx + 1
						Next
					End If
				Else
					' Not composite key
					aKeyValue = ContentListQuery.Instance.TableDefinition.PrimaryKey.ParseValue(CType(key, String))
				End If
			End If
			' Returns Nothing when the table has no primary key.
			Return aKeyValue
		End Function

		'=== Start: Additional methods not generated in XML table definition string
		'=== End: Additional methods
	End Class
End Namespace
