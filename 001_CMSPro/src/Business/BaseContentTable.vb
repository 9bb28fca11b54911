Imports System
Imports System.Collections

Imports CMSPro.Data

Imports BaseClasses
Imports BaseClasses.Data

Imports CMSPro.Business

	
Namespace Business

	''' <summary>
	''' The generated superclass for the <see cref="ContentTable"></see> class.
	''' </summary>
	''' <remarks>
	''' This class is not intended to be instantiated directly.  To obtain an instance of this class, 
	''' use the methods of the <see cref="ContentTable"></see> class.
	''' </remarks>
	''' <seealso cref="ContentTable"></seealso>

	<Serializable()> _
	Public Class BaseContentTable
		Inherits PrimaryKeyTable

		''' <summary>
		''' Initialize is Overridable and runs from the base constructor. An override in a subclass
		''' runs before that subclass's own field initializers, so it must not rely on them.
		''' </summary>
		Protected Sub New()
			Me.Initialize()
		End Sub

		Protected Overridable Sub Initialize()

			Dim xmlTableMapping As New XmlTableDefinition(TableDefinitionString)

			TableDefinition = New TableDefinition()
			' These names are resolved by reflection inside the App_Code assembly. Renaming
			' ContentTable, ContentRecord or the namespace means updating these strings as well.
			TableDefinition.TableClassName = System.Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.ContentTable")

			xmlTableMapping.InitializeTableDefinition(TableDefinition)
			ConnectionName = xmlTableMapping.GetConnectionName()

			RecordClassName = System.Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.ContentRecord")
			ApplicationName = "App_Code"
			DataAdapter = New ContentSqlTable()
			CType(DataAdapter, ContentSqlTable).ConnectionName = ConnectionName
			CType(DataAdapter, ContentSqlTable).ApplicationName = ApplicationName
			TableDefinition.AdapterMetaData = DataAdapter.AdapterMetaData

		End Sub

		Private ReadOnly TableDefinitionString As String = ContentDefinition.GetXMLString()

		#Region "Expressions for column ContentID"

		''' <summary>
		''' The expression for the column with Id,  ContentID
		''' </summary>
		Public ReadOnly Property ContentIDColumn() As NumberColumn
			Get
				' The indexes 0 to 5 follow the column order in the XML definition. Reordering
				' columns there silently remaps these properties. A column of a different type
				' fails the implicit cast at runtime with InvalidCastException.
				Return Me.TableDefinition.ColumnList(0)
			End Get
		End Property

		''' <summary>
		''' The unique key used to represent the column, ContentID
		''' </summary>
		Public Overloads Shared ReadOnly Property ContentID() As NumberColumn
			Get
				' Shared accessors always read from the ContentTable.Instance singleton, never
				' from another instance.
				Return ContentTable.Instance.ContentIDColumn
			End Get
		End Property

		#End Region


		#Region "Expressions for column ContentUnitID"

		''' <summary>
		''' The expression for the column with Id,  ContentUnitID
		''' </summary>
		Public ReadOnly Property ContentUnitIDColumn() As NumberColumn
			Get
				Return Me.TableDefinition.ColumnList(1)
			End Get
		End Property

		''' <summary>
		''' The unique key used to represent the column, ContentUnitID
		''' </summary>
		Public Overloads Shared ReadOnly Property ContentUnitID() As NumberColumn
			Get
				Return ContentTable.Instance.ContentUnitIDColumn
			End Get
		End Property

		#End Region


		#Region "Expressions for column Body"

		''' <summary>
		''' The expression for the column with Id,  Body
		''' </summary>
		Public ReadOnly Property BodyColumn() As ClobColumn
			Get
				Return Me.TableDefinition.ColumnList(2)
			End Get
		End Property

		''' <summary>
		''' The unique key used to represent the column, Body
		''' </summary>
		Public Overloads Shared ReadOnly Property Body() As ClobColumn
			Get
				Return ContentTable.Instance.BodyColumn
			End Get
		End Property

		#End Region


		#Region "Expressions for column StoryOrder"

		''' <summary>
		''' The expression for the column with Id,  StoryOrder
		''' </summary>
		Public ReadOnly Property StoryOrderColumn() As NumberColumn
			Get
				Return Me.TableDefinition.ColumnList(3)
			End Get
		End Property

		''' <summary>
		''' The unique key used to represent the column, StoryOrder
		''' </summary>
		Public Overloads Shared ReadOnly Property StoryOrder() As NumberColumn
			Get
				Return ContentTable.Instance.StoryOrderColumn
			End Get
		End Property

		#End Region


		#Region "Expressions for column DateStamp"

		''' <summary>
		''' The expression for the column with Id,  DateStamp
		''' </summary>
		Public ReadOnly Property DateStampColumn() As DateColumn
			Get
				Return Me.TableDefinition.ColumnList(4)
			End Get
		End Property

		''' <summary>
		''' The unique key used to represent the column, DateStamp
		''' </summary>
		Public Overloads Shared ReadOnly Property DateStamp() As DateColumn
			Get
				Return ContentTable.Instance.DateStampColumn
			End Get
		End Property

		#End Region


		#Region "Expressions for column ContentImage"

		''' <summary>
		''' The expression for the column with Id,  ContentImage
		''' </summary>
		Public ReadOnly Property ContentImageColumn() As BaseClasses.Data.ImageColumn
			Get
				Return Me.TableDefinition.ColumnList(5)
			End Get
		End Property

		''' <summary>
		''' The unique key used to represent the column, ContentImage
		''' </summary>
		Public Overloads Shared ReadOnly Property ContentImage() As BaseClasses.Data.ImageColumn
			Get
				Return ContentTable.Instance.ContentImageColumn
			End Get
		End Property

		#End Region


		#Region "Shared Helper Methods"

		''' <summary>
		''' Retrieves an array of ContentRecord records from the database by constructing
		''' a SQL WHERE clause from the string passed in.  Pagination is not used, and so this
		''' may return a large number of records.  To limit the number of records, construct a
		''' more selective WHERE clause. The maximum number of records which this method will load
		''' is determined by the <see cref="Data.BaseTable.MaxBatchSize" /> property.  If this limit is reached, pagination
		''' can be used.  There is also a version of this method which uses pagination and returns
		''' the total record count.
		''' </summary>
		''' <param name="where">A SQL WHERE clause.</param>
		''' <returns>An array of ContentRecord objects.</returns>
		Public Shared Function GetRecords(ByVal where As String) As ContentRecord()

			' This reads the first page only, capped at MAX_BATCH_SIZE. Rows beyond the cap are
			' dropped without notice.
			Return GetRecords(where, Nothing, BaseTable.MIN_PAGE_NUMBER, BaseTable.MAX_BATCH_SIZE)
		End Function

		''' <summary>
		''' Retrieves an array of ContentRecord records from the database by constructing
		''' a SQL WHERE clause from the string passed in, and sorting the results according to the given OrderBy object.
		''' Pagination is not used, and so this may return a large number of records.  To limit the number of records, 
		''' construct a more selective WHERE clause. The maximum number of records which this method will load
		''' is determined by the <see cref="Data.BaseTable.MaxBatchSize" /> property.  If this limit is reached, pagination
		''' can be used.  There is also a version of this method which uses pagination and returns
		''' the total record count.
		''' </summary>
		''' <param name="where">A SQL WHERE clause.</param>
		''' <param name="orderBy">An OrderBy object defining how to sort the output array.</param>
		''' <returns>An array of ContentRecord objects.</returns>
		''' <seealso cref="CMSPro.Business.ContentTable.GetRecords(WhereClause, OrderBy, Integer, Integer)"></seealso>
		Public Shared Function GetRecords(ByVal where As String, ByVal orderBy As OrderBy) As ContentRecord()

			Return GetRecords(where, orderBy, BaseTable.MIN_PAGE_NUMBER, BaseTable.MAX_BATCH_SIZE)
		End Function

		''' <summary>
		''' Retrieves an array of ContentRecord records from the database by constructing
		''' a SQL WHERE clause from the string passed in, and sorting the results according to the given OrderBy object.
		''' Pagination is enabled, and the page index and page size determine which subset of the total number of
		''' records to retrieve.
		''' </summary>
		''' <param name="where">A SQL WHERE clause.</param>
		''' <param name="orderBy">An OrderBy object defining how to sort the output array.</param>
		''' <param name="pageIndex">The zero-based page index.</param>
		''' <param name="pageSize">The maximum number of objects to return.</param>
		''' <returns>An array of ContentRecord objects.</returns>
		Public Shared Function GetRecords(ByVal where As String, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As ContentRecord()

			Dim filter As SqlFilter = Nothing
			' A Nothing or whitespace-only clause leaves filter as Nothing, so every record
			' matches, up to the page size.
			If (where IsNot Nothing) AndAlso (where.Trim() <> "") Then
				filter = New SqlFilter(where)
			End If

			Dim recordList As ArrayList = ContentTable.Instance.GetRecordList(filter, orderBy, pageIndex, pageSize)
			' ToArray with the element type gives an empty array, not Nothing, when no rows match.
			' It throws InvalidCastException if the list holds anything other than ContentRecord.
			Dim recordArray() As ContentRecord = CType(recordList.ToArray(GetType(ContentRecord)), ContentRecord())

			Return recordArray
		End Function

		''' <summary>
		''' Retrieves an array of ContentRecord records from the database by constructing
		''' a WhereClause object with the parameters passed in, and sorting the results 
		''' according to the given OrderBy object.
		''' Pagination is enabled, and the page index and page size determine which subset of the total number of
		''' records to retrieve.
		''' </summary>
		''' <param name="where">A WhereClause object.</param>
		''' <param name="orderBy">An OrderBy object defining how to sort the output array.</param>
		''' <param name="pageIndex">The zero-based page index.</param>
		''' <param name="pageSize">The maximum number of objects to return.</param>
		''' <returns>An array of ContentRecord objects.</returns>
		Public Shared Function GetRecords(ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As ContentRecord()

			' where must not be Nothing, because GetFilter is called on it directly. The same
			' holds for GetRecordCount, GetValues, GetSum and GetCount.
			Dim recordList As ArrayList = ContentTable.Instance.GetRecordList(where.GetFilter(), orderBy, pageIndex, pageSize)
			Dim recordArray() As ContentRecord = CType(recordList.ToArray(GetType(ContentRecord)), ContentRecord())

			Return recordArray
		End Function

		''' <summary>
		''' Retrieves the total number of ContentRecord records from the database by constructing
		''' a SQL WHERE clause from the string passed in.
		''' Pagination is not used, and so the entire set of records which matches the where clause
		''' is counted and returned.
		''' </summary>
		''' <param name="where">A SQL WHERE clause.</param>
		''' <returns>The total number of ContentRecord objects matching the given WHERE Clause.</returns>
		Public Shared Function GetRecordCount(ByVal where As String) As Integer

			Dim filter As SqlFilter = Nothing
			If (where IsNot Nothing) AndAlso (where.Trim() <> "") Then
				filter = New SqlFilter(where)
			End If

			' CInt throws OverflowException if the count exceeds Integer.MaxValue.
			Dim count As Integer = CInt(ContentTable.Instance.GetRecordListCount(filter, Nothing))

			Return count
		End Function

		''' <summary>
		''' Retrieves the total number of ContentRecord records from the database by constructing
		''' a WhereClause object with the parameters passed in.
		''' Pagination is not used, and so the entire set of records which matches the where clause
		''' is counted and returned.
		''' </summary>
		''' <param name="where">A WhereClause object.</param>
		''' <returns>The total number of ContentRecord objects matching the given WhereClause.</returns>
		''' <seealso cref="CMSPro.Business.ContentTable.GetRecordCount(String)"></seealso>
		Public Shared Function GetRecordCount(ByVal where As WhereClause) As Integer

			Dim count As Integer = CInt(ContentTable.Instance.GetRecordListCount(where.GetFilter(), Nothing))

			Return count
		End Function

		''' <summary>
		''' Retrieves a single record from the datasource by constructing
		''' a SQL WHERE clause from the string passed in.  If more than one record is 
		''' found based on the where clause, then only the first one is returned.
		''' </summary>
		''' <param name="where">A SQL WHERE clause.</param>
		''' <returns>A single ContentRecord object, or null of none found.</returns>
		''' <seealso cref="CMSPro.Business.ContentTable.GetRecords(String)"></seealso>
		Public Shared Overloads Function GetRecord(ByVal where As String) As ContentRecord

			Dim orderBy As OrderBy = Nothing
			Return GetRecord(where, orderBy)
		End Function

		''' <summary>
		''' Retrieves a single record from the datasource by constructing
		''' a SQL WHERE clause from the string passed in, and sorting the results according to the given OrderBy object.
		''' If more than one record is 
		''' found based on the where clause, then only the first one is returned.
		''' </summary>
		''' <param name="where">A SQL WHERE clause.</param>
		''' <param name="orderBy">An OrderBy object defining how to sort the output set.</param>
		''' <returns>A single ContentRecord object, or null of none found.</returns>
		''' <seealso cref="CMSPro.Business.ContentTable.GetRecords(String, OrderBy)"></seealso>
		Public Shared Overloads Function GetRecord(ByVal where As String, ByVal orderBy As OrderBy) As ContentRecord

			Dim filter As SqlFilter = Nothing
			If (where IsNot Nothing) AndAlso (where.Trim() <> "") Then
				filter = New SqlFilter(where)
			End If

			' Only the first page of MIN_BATCH_SIZE rows is fetched. With orderBy Nothing, "first"
			' is whatever order the database returns.
			Dim recordList As ArrayList = ContentTable.Instance.GetRecordList(filter, orderBy, BaseTable.MIN_PAGE_NUMBER, BaseTable.MIN_BATCH_SIZE)

			Dim record As ContentRecord = Nothing
			' An empty result returns Nothing rather than throwing.
			If recordList.Count > 0 Then
				record = CType(recordList(0), ContentRecord)
			End If

			Return record
		End Function

		''' <summary>
		''' Retrieves an array of values from a single column defined by the expression passed in.
		''' Records are filtered by constructing
		''' a WhereClause object with the parameters passed in, and sorted according to the OrderBy object passed in.
		''' A maximum number of items can be passed to prevent an inadvertent load of too much data.
		''' </summary>
		''' <param name="where">A WhereClause object</param>
		''' <param name="orderBy">An OrderBy object.</param>
		''' <param name="maxItems">The maximum number of values to return.  Set to minus one to avoid limiting the result.</param>
		''' <param name="col">A column expression (BaseColumn) to select the values from.</param>
		''' <returns>An array of values from the given column.</returns>
		Public Shared Function GetValues(ByVal col As BaseColumn, ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal maxItems As Integer) As String()

			Dim selection As New SqlBuilderColumnSelection(False, True)
			selection.AddColumn(col)

			' maxItems becomes the page size of the first page. Per the documented contract, -1
			' means no limit.
			Return ContentTable.Instance.GetColumnValues(selection, where.GetFilter(), orderBy, BaseTable.MIN_PAGE_NUMBER, maxItems)
		End Function

		''' <summary>
		''' These overloads load records through GetRecords, so the same batch cap and empty-clause
		''' rule apply to the DataTable.
		''' </summary>
		Public Shared Function GetDataTable(ByVal where As String) As DataTable

			Dim recordArray() As ContentRecord = GetRecords(where)
			Return ContentTable.Instance.CreateDataTable(recordArray, Nothing)
		End Function

		Public Shared Function GetDataTable(ByVal where As String, ByVal orderBy As OrderBy) As DataTable

			Dim recordArray() As ContentRecord = GetRecords(where, orderBy)
			Return ContentTable.Instance.CreateDataTable(recordArray, Nothing)
		End Function

		Public Shared Function GetDataTable(ByVal where As String, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As DataTable

			Dim recordArray() As ContentRecord = GetRecords(where, orderBy, pageIndex, pageSize)
			Return ContentTable.Instance.CreateDataTable(recordArray, Nothing)
		End Function

		''' <summary>
		''' Deletes a set of records from the database by constructing
		''' a SQL WHERE clause from the string passed in.  For large data sets, this can
		''' be faster than loading each record and deleting it individually.  Cached
		''' records and BaseRecord instances already in memory will not be affected.
		''' Also, any listeners will not be informed of the delete.
		''' </summary>
		''' <param name="where">A SQL WHERE clause.</param>
		Public Shared Sub DeleteRecords(ByVal where As String)
			' String comparison with Nothing in VB treats Nothing as "", so Nothing, empty and
			' all-whitespace clauses fall here and delete nothing. This is unlike the read
			' methods, where the same input means "no filter, match everything". Keep this branch
			' empty so a blank clause can never reach DeleteRecordList.
			If (where = Nothing) OrElse (where.Trim() = "") Then
			Else

				Dim filter As New SqlFilter(where)
				ContentTable.Instance.DeleteRecordList(filter)
			End If
		End Sub

		Public Shared Function Export(ByVal where As String) As String

			Dim filter As SqlFilter = Nothing
			If (where IsNot Nothing) AndAlso (where.Trim() <> "") Then
				filter = New SqlFilter(where)
			End If

			Return ContentTable.Instance.ExportRecordData(filter)
		End Function

		Public Shared Function Export(ByVal where As WhereClause) As String

			Dim filter As BaseFilter = Nothing
			' A Nothing WhereClause passes no filter, matching the String overload's handling of
			' an empty clause.
			If (where IsNot Nothing) Then filter = where.GetFilter()
			Return ContentTable.Instance.ExportRecordData(filter)
		End Function

		Public Shared Function GetSum(ByVal col As BaseColumn, ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String

			Dim selection As New SqlBuilderColumnSelection(False, False)
			selection.AddColumn(col, SqlBuilderColumnOperation.OperationType.SUM)
			' The SUM is returned as the string GetColumnStatistics produces, so callers must
			' parse it themselves.
			Dim val As String = ContentTable.Instance.GetColumnStatistics(selection, where.GetFilter(), orderBy, pageIndex, pageSize)
			Return val
		End Function

		Public Shared Function GetCount(ByVal col As BaseColumn, ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String

			Dim selection As New SqlBuilderColumnSelection(False, False)
			selection.AddColumn(col, SqlBuilderColumnOperation.OperationType.COUNT)
			Dim val As String = ContentTable.Instance.GetColumnStatistics(selection, where.GetFilter(), orderBy, pageIndex, pageSize)
			Return val
		End Function

		Public Overloads Shared Function GetColumns() As BaseColumn()

			Return ContentTable.Instance.TableDefinition.Columns
		End Function

		Public Overloads Shared Function GetColumnList() As ColumnList

			Return ContentTable.Instance.TableDefinition.ColumnList
		End Function

		''' <summary>
		''' Creates a new record object.  The returned object is not persistent until 
		''' the Create() method is called on it.
		''' </summary>
		''' <returns>A new ContentRecord object.</returns>
		''' <seealso cref="CMSPro.Business.ContentTable.CreateNewRecord(String)"></seealso>
		Public Shared Function CreateNewRecord() As IRecord

			' The record exists only in memory until Create is called on it.
			Return ContentTable.Instance.CreateRecord()
		End Function

		Public Shared Function CreateNewRecord(ByVal tempId As String) As IRecord

			Dim record As IRecord

			record = ContentTable.Instance.CreateRecord(tempId)

			Return record
		End Function

		''' <summary>
		''' An unknown column name reports True, so callers treat it as read-only rather than
		''' writing to it.
		''' </summary>
		Public Shared Function isReadOnlyColumn(ByVal columnName As String) As Boolean
			Dim col As BaseColumn = GetColumn(columnName)
			If Not IsNothing(col) Then
				Return col.IsValuesReadOnly
			Else
				Return True
			End If
		End Function

		''' <summary>
		''' Takes a string expression which evaluates to a valid database column name,
		''' and returns a database Column object.  This is
		''' done by walking the database relationships tree and the first match for a 
		''' given column name is returned.  If the column name is ambiguous, then
		''' any one of the matching columns may be returned. To avoid ambiguity, specify
		''' a column name that is unique across all tables, or construct the Column object
		''' manually by providing the table metadata if available.
		''' </summary>
		''' <param name="uniqueColumnName">A available database column name</param>
		''' <returns>A Column object.</returns>
		Public Shared Function GetColumn(ByVal uniqueColumnName As String) As BaseColumn

			Dim col As BaseColumn = ContentTable.Instance.TableDefinition.ColumnList.GetByUniqueName(uniqueColumnName)
			Return col
		End Function

		''' <summary>
		''' Retrieves a single record by a given primary key value.
		''' </summary>
		''' <param name="id">The prmary key value.</param>
		''' <param name="bMutable">Indicates whether a mutable or immutable record will be returned.</param>
		''' <returns>A single ContentRecord record, or null if not found.</returns>
		Public Shared Overloads Function GetRecord(ByVal id As String, ByVal bMutable As Boolean) As ContentRecord

			' Passing bMutable False returns an immutable record, which DoesRecordExist uses for
			' its lookup.
			Dim record As ContentRecord = CType(ContentTable.Instance.GetRecordData(id, bMutable), ContentRecord)
			Return record
		End Function

		''' <summary>
		''' Retrieves a single record by a given primary key value.
		''' </summary>
		''' <param name="id">The prmary key value.</param>
		''' <param name="bMutable">Indicates whether a mutable or immutable record will be returned.</param>
		''' <returns>A single ContentRecord record, or null if not found.</returns>
		Public Shared Overloads Function GetRecord(ByVal id As KeyValue, ByVal bMutable As Boolean) As ContentRecord


			Dim record As ContentRecord = CType(ContentTable.Instance.GetRecordData(id, bMutable), ContentRecord)
			Return record
		End Function

		''' <summary>
		''' This is an instance method, unlike the Shared helpers, so call it on
		''' ContentTable.Instance. Every value is passed as a string and set through SetString for
		''' its column.
		''' </summary>
		Public Function NewRecord(ByVal ContentUnitIDValue As String, ByVal BodyValue As String, ByVal StoryOrderValue As String, _
			ByVal DateStampValue As String, ByVal ContentImageValue As String) As KeyValue

			' ContentID is never set here. The key is read with GetID only after Create has stored
			' the record.
			Dim rec As IPrimaryKeyRecord = CType(Me.CreateRecord(), IPrimaryKeyRecord)
			rec.SetString(ContentUnitIDValue, ContentUnitIDColumn)
			rec.SetString(BodyValue, BodyColumn)
			rec.SetString(StoryOrderValue, StoryOrderColumn)
			rec.SetString(DateStampValue, DateStampColumn)
			rec.SetString(ContentImageValue, ContentImageColumn)
			rec.Create()

			Dim key As KeyValue
			key = rec.GetID()

			Return key

		End Function

		''' <summary>
		''' Deletes a single record by a given primary key value.
		''' </summary>
		''' <param name="kv">The prmary key value.</param>
		''' <remarks>Use this method with caution - the record will be deleted immediately in the database.</remarks>
		''' <seealso cref="CMSPro.Business.ContentTable.GetRecord(String)"></seealso>
		''' <seealso cref="CMSPro.Business.ContentTable.GetRecords(String)"></seealso>
		Public Shared Sub DeleteRecord(ByVal kv As KeyValue)

			ContentTable.Instance.DeleteOneRecord(kv)
		End Sub

		Public Shared Function DoesRecordExist(ByVal kv As KeyValue) As Boolean
			' Only an exception from GetRecord turns this False; a database error, such as a failed
			' connection, is passed on. The returned record itself is never inspected.
			Dim ret As Boolean = True
			Try
				GetRecord(kv, False)
			Catch ex As System.Data.Common.DbException
				Throw
			Catch ex As Exception
				ret = False
			End Try
			Return ret
		End Function

		''' <summary>
		''' Returns the names of the columns making up the primary key for this table.
		''' </summary>
		''' <returns>An array containing the Column names.</returns>
		''' <seealso cref="CMSPro.Business.ContentTable.GetKeyValue"></seealso>
		Public Shared Function GetPrimaryKeyColumns() As ColumnList

			' Returns Nothing when the table definition has no primary key, so callers must check
			' before iterating.
			If Not (IsNothing(ContentTable.Instance.TableDefinition.PrimaryKey)) Then
				Return CType(ContentTable.Instance.TableDefinition.PrimaryKey, BaseKey).Columns
			Else
				Return Nothing
			End If

		End Function

		''' <summary>
		''' Takes the primary key column values contained in a Hashtable and returns a KeyValue object.
		''' </summary>
		''' <param name="key">An Object containing the key data.</param>
		''' <returns>A KeyValue object.</returns>
		''' <remarks>
		''' The Hashtable needs to have one entry for each column in the primary key of this table.
		''' The key used in the hashtable is the unique name like ContentID.
		''' </remarks>
		''' <seealso cref="CMSPro.Business.ContentTable.GetPrimaryKeyColumns"></seealso>
		Public Shared Function GetKeyValue(ByVal key As Object) As KeyValue

			Dim kv As KeyValue = Nothing

			' With no primary key defined, kv stays Nothing and Nothing is returned.
			If Not (IsNothing(ContentTable.Instance.TableDefinition.PrimaryKey)) Then

				Dim IsCompositeKey As Boolean = False
				IsCompositeKey = CType(ContentTable.Instance.TableDefinition.PrimaryKey, BaseKey).IsCompositeKey

				If (IsCompositeKey AndAlso key.GetType().IsArray) Then

					' For a composite complex key, an array of values is passed in.
					' the values are expected to be in the same order as the columns list in the TableDefinition

					kv = New KeyValue()

					Dim val As String = ""
					Dim columns As ColumnList
					Dim values As Array = CType(key, Array)
					Dim colIndex, arraysize As Integer
					If Not IsNothing(values) Then
						arraysize = values.Length
						columns = CType(ContentTable.Instance.TableDefinition.PrimaryKey, BaseKey).Columns
						colIndex = 0
						For Each col As BaseColumn In columns

							' Values are taken by position, so element 0 pairs with the first key
							' column. An array shorter than the column list throws
							' IndexOutOfRangeException from GetValue.
							val = CType(values.GetValue(colIndex), String)

							' Custom-select tables key elements by UniqueName, all others by
							' InternalName. Lookups built from this KeyValue must use the same
							' naming.
							If (ContentTable.Instance.TableDefinition.TableType = TableDefinition.TableTypes.SQL_CUSTOM_SELECT) Then
								kv.AddElement(col.UniqueName, val)
							Else
								kv.AddElement(col.InternalName, val)
							End If
							colIndex += 1

						Next
					End If

				Else
					kv = ContentTable.Instance.TableDefinition.PrimaryKey.ParseValue(CStr(key))
				End If
			End If

			Return kv
		End Function

		#End Region
		
	End Class
	
End Namespace
