' Builds a virtual table over the ContentSections table and runs every query on it through the
' single ShowContentTablePageQuery.Instance. Initialize loads the column list from the XML string
' that ShowContentTablePageDefinition supplies. It then sets the record and table class names and
' connects a ShowContentTablePageSqlQuery adapter that uses the same connection name. The shared
' methods turn a string or WhereClause condition into a BaseFilter. They pass it to the inherited
' record, count, export, delete and statistics operations, then cast the results to
' ShowContentTablePageRecord. The constructor is protected, so the subclass owns the only
' instance.
Imports System
Imports System.Collections
Imports System.Data
Imports BaseClasses
Imports BaseClasses.Data
Imports CMSPro.Data

Namespace Business

	<Serializable()> _
	Public Class BaseShowContentTablePageQuery
		Inherits VirtualTable

		''' <summary>
		''' Field initializers run right after MyBase.New, so this string is already set when the
		''' constructor goes on to call Initialize.
		''' </summary>
		Private ReadOnly TableDefinitionString As String = ShowContentTablePageDefinition.GetXMLString()

		Protected Sub New()
			MyBase.New()
			Me.Initialize()
		End Sub

		''' <summary>
		''' The order of steps matters. TableDefinition must exist before InitializeTableDefinition
		''' fills it. ConnectionName must be read from the definition before it is copied to the
		''' adapter. The adapter must exist before its AdapterMetaData is copied back into the
		''' definition.
		''' </summary>
		Protected Overridable Sub Initialize()
			Dim def As New XmlTableDefinition(TableDefinitionString)
			Me.TableDefinition = New TableDefinition()
			def.InitializeTableDefinition(Me.TableDefinition)
			' CreateQualifiedName gives the form "CMSPro.Business.ShowContentTablePageQuery,
			' App_Code", which is a type name followed by the assembly name.
			Me.TableDefinition.TableClassName = System.Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.ShowContentTablePageQuery")
			' The virtual table selects from the ContentSections table definition, which is loaded
			' by type name. Queries use the alias set on the next line.
			Me.TableDefinition.VirtualFromClauseTable = BaseTable.CreateInstance("CMSPro.Business.ContentSectionsTable, App_Code").TableDefinition
			Me.TableDefinition.VirtualFromClauseTableAlias = "ContentSections"
			Me.ConnectionName = def.GetConnectionName()
			Me.RecordClassName = System.Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.ShowContentTablePageRecord")
			Me.DataAdapter = New ShowContentTablePageSqlQuery()
			' The adapter gets the table's connection name, so its queries go to the same database
			' the definition names.
			CType(Me.DataAdapter, ShowContentTablePageSqlQuery).ConnectionName = Me.ConnectionName
			Me.TableDefinition.AdapterMetaData = Me.DataAdapter.AdapterMetaData
		End Sub

		''' <summary>
		''' The filter is created lazily on the first read. If it is later set to Nothing, the next
		''' read builds a fresh one.
		''' </summary>
		Public Overrides Property InnerFilter() As BaseFilter
			Get
				If MyBase.InnerFilter Is Nothing Then
					MyBase.InnerFilter = CreateInnerFilter()
				End If
				Return MyBase.InnerFilter
			End Get
			Set(ByVal value As BaseFilter)
				MyBase.InnerFilter = value
			End Set
		End Property

		Protected Overridable Function CreateInnerFilter() As BaseFilter
			Dim filter As BaseFilter
			' Starts as an AND compound with no member filter, so any conditions added later must
			' all hold.
			Dim compound As New CompoundFilter(CompoundFilter.CompoundingOperators.And_Operator, Nothing)
			filter = compound
			Return filter
		End Function

		''' <summary>
		''' Each column accessor reads ColumnList by position: 0 is SectionName, 1 is
		''' ContentSectionID and 2 is ProjectID. If the XML definition is reordered, these casts
		''' fail or return the wrong column.
		''' </summary>
		Public ReadOnly Property SectionName_ContentSectionsColumn() As BaseClasses.Data.StringColumn
			Get
				Return CType(Me.TableDefinition.ColumnList(0), BaseClasses.Data.StringColumn)
			End Get
		End Property

		''' <summary>
		''' The shared wrappers go through ShowContentTablePageQuery.Instance, so they always use
		''' the singleton's definition.
		''' </summary>
		Public Shared ReadOnly Property SectionName_ContentSections() As BaseClasses.Data.StringColumn
			Get
				Return ShowContentTablePageQuery.Instance.SectionName_ContentSectionsColumn
			End Get
		End Property

		Public ReadOnly Property ContentSectionID_ContentSectionsColumn() As BaseClasses.Data.NumberColumn
			Get
				Return CType(Me.TableDefinition.ColumnList(1), BaseClasses.Data.NumberColumn)
			End Get
		End Property

		Public Shared ReadOnly Property ContentSectionID_ContentSections() As BaseClasses.Data.NumberColumn
			Get
				Return ShowContentTablePageQuery.Instance.ContentSectionID_ContentSectionsColumn
			End Get
		End Property

		Public ReadOnly Property ProjectID_ContentSectionsColumn() As BaseClasses.Data.NumberColumn
			Get
				Return CType(Me.TableDefinition.ColumnList(2), BaseClasses.Data.NumberColumn)
			End Get
		End Property

		Public Shared ReadOnly Property ProjectID_ContentSections() As BaseClasses.Data.NumberColumn
			Get
				Return ShowContentTablePageQuery.Instance.ProjectID_ContentSectionsColumn
			End Get
		End Property

		''' <summary>
		''' With no paging arguments, this returns the first page at MAX_BATCH_SIZE.
		''' </summary>
		Public Shared Function GetRecords(ByVal where As String) As ShowContentTablePageRecord()
			Return GetRecords(where, Nothing, BaseTable.MIN_PAGE_NUMBER, BaseTable.MAX_BATCH_SIZE)
		End Function

		Public Shared Function GetRecords(ByVal where As String, ByVal orderBy As OrderBy) As ShowContentTablePageRecord()
			Return GetRecords(where, orderBy, BaseTable.MIN_PAGE_NUMBER, BaseTable.MAX_BATCH_SIZE)
		End Function

		Public Shared Function GetRecords(ByVal where As String, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As ShowContentTablePageRecord()
			Dim recList As ArrayList
			Dim whereFilter As SqlFilter = Nothing
			' A where value that is Nothing, empty or only spaces, such as "  ", leaves
			' whereFilter as Nothing, so no filter is passed on.
			If where IsNot Nothing AndAlso where.Trim() <> "" Then
				whereFilter = New SqlFilter(where)
			End If
			recList = ShowContentTablePageQuery.Instance.GetRecordList(whereFilter, orderBy, pageIndex, pageSize)
			' ToArray(Type) copies the ArrayList into a typed array. The cast succeeds only if
			' every element is a ShowContentTablePageRecord.
			Return CType(recList.ToArray(GetType(ShowContentTablePageRecord)), ShowContentTablePageRecord())
		End Function

		Public Shared Function GetRecords(ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As ShowContentTablePageRecord()
			' The where argument is dereferenced without a check, so it must not be Nothing.
			' Export(WhereClause) is the only overload that checks for Nothing.
			Dim recList As ArrayList = ShowContentTablePageQuery.Instance.GetRecordList(where.GetFilter(), orderBy, pageIndex, pageSize)
			Return CType(recList.ToArray(GetType(ShowContentTablePageRecord)), ShowContentTablePageRecord())
		End Function

		Public Shared Function GetRecordCount(ByVal where As String) As Integer
			Dim whereFilter As SqlFilter = Nothing
			If where IsNot Nothing AndAlso where.Trim() <> "" Then
				whereFilter = New SqlFilter(where)
			End If
			' The count is taken without an order and converted to Integer.
			Return CInt(ShowContentTablePageQuery.Instance.GetRecordListCount(whereFilter, Nothing))
		End Function

		Public Shared Function GetRecordCount(ByVal where As WhereClause) As Integer
			Return CInt(ShowContentTablePageQuery.Instance.GetRecordListCount(where.GetFilter(), Nothing))
		End Function

		Public Shared Function GetRecord(ByVal where As String) As ShowContentTablePageRecord
			Dim orderBy As OrderBy = Nothing
			Return GetRecord(where, orderBy)
		End Function

		Public Shared Function GetRecord(ByVal where As String, ByVal orderBy As OrderBy) As ShowContentTablePageRecord
			Dim recList As ArrayList
			Dim whereFilter As SqlFilter = Nothing
			If where IsNot Nothing AndAlso where.Trim() <> "" Then
				whereFilter = New SqlFilter(where)
			End If
			' Only the first page of MIN_BATCH_SIZE rows is fetched. The method returns the first
			' row, chosen by orderBy, or Nothing when no row matches.
			recList = ShowContentTablePageQuery.Instance.GetRecordList(whereFilter, orderBy, BaseTable.MIN_PAGE_NUMBER, BaseTable.MIN_BATCH_SIZE)
			Dim rec As ShowContentTablePageRecord = Nothing
			If recList.Count > 0 Then
				rec = CType(recList(0), ShowContentTablePageRecord)
			End If
			Return rec
		End Function

		Public Shared Function GetValues(ByVal col As BaseColumn, ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal maxItems As Integer) As String()
			' The maxItems value is used as the page size on the first page, which caps how many
			' values come back.
			Dim retCol As New SqlBuilderColumnSelection(False, True)
			retCol.AddColumn(col)
			Return ShowContentTablePageQuery.Instance.GetColumnValues(retCol, where.GetFilter(), orderBy, BaseTable.MIN_PAGE_NUMBER, maxItems)
		End Function

		''' <summary>
		''' These overloads load typed records through GetRecords with the same paging, then convert
		''' them to a DataTable.
		''' </summary>
		Public Shared Function GetDataTable(ByVal where As String) As DataTable
			Dim recs As ShowContentTablePageRecord() = GetRecords(where)
			Return ShowContentTablePageQuery.Instance.CreateDataTable(recs, Nothing)
		End Function

		Public Shared Function GetDataTable(ByVal where As String, ByVal orderBy As OrderBy) As DataTable
			Dim recs As ShowContentTablePageRecord() = GetRecords(where, orderBy)
			Return ShowContentTablePageQuery.Instance.CreateDataTable(recs, Nothing)
		End Function

		Public Shared Function GetDataTable(ByVal where As String, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As DataTable
			Dim recs As ShowContentTablePageRecord() = GetRecords(where, orderBy, pageIndex, pageSize)
			Return ShowContentTablePageQuery.Instance.CreateDataTable(recs, Nothing)
		End Function

		Public Shared Sub DeleteRecords(ByVal where As String)
			' A where value that is Nothing, empty or only spaces deletes nothing, so
			' DeleteRecordList never gets an empty filter.
			If where = Nothing OrElse where.Trim() = "" Then
			Else
				Dim whereFilter As New SqlFilter(where)
				ShowContentTablePageQuery.Instance.DeleteRecordList(whereFilter)
			End If
		End Sub

		Public Shared Function Export(ByVal where As String) As String
			Dim whereFilter As SqlFilter = Nothing
			If where IsNot Nothing AndAlso where.Trim() <> "" Then
				whereFilter = New SqlFilter(where)
			End If
			Return ShowContentTablePageQuery.Instance.ExportRecordData(whereFilter)
		End Function

		''' <summary>
		''' Unlike the other WhereClause overloads, this one accepts Nothing and then exports with
		''' no filter.
		''' </summary>
		Public Shared Function Export(ByVal where As WhereClause) As String
			Dim whereFilter As BaseFilter = Nothing
			If where IsNot Nothing Then
				whereFilter = where.GetFilter()
			End If
			Return ShowContentTablePageQuery.Instance.ExportRecordData(whereFilter)
		End Function

		''' <summary>
		''' GetSum and GetCount each add one column with an aggregate operation and return the
		''' statistic as a string, over the given page.
		''' </summary>
		Public Shared Function GetSum(ByVal col As BaseColumn, ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String
			Dim colSel As New SqlBuilderColumnSelection(False, False)
			colSel.AddColumn(col, SqlBuilderColumnOperation.OperationType.Sum)
			Return ShowContentTablePageQuery.Instance.GetColumnStatistics(colSel, where.GetFilter(), orderBy, pageIndex, pageSize)
		End Function

		Public Shared Function GetCount(ByVal col As BaseColumn, ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String
			Dim colSel As New SqlBuilderColumnSelection(False, False)
			colSel.AddColumn(col, SqlBuilderColumnOperation.OperationType.Count)
			Return ShowContentTablePageQuery.Instance.GetColumnStatistics(colSel, where.GetFilter(), orderBy, pageIndex, pageSize)
		End Function

		Public Shared Function GetColumns() As BaseColumn()
			Return ShowContentTablePageQuery.Instance.TableDefinition.Columns
		End Function

		Public Shared Function GetColumnList() As ColumnList
			Return ShowContentTablePageQuery.Instance.TableDefinition.ColumnList
		End Function

		Public Shared Function CreateNewRecord() As IRecord
			Return ShowContentTablePageQuery.Instance.CreateRecord()
		End Function

		Public Shared Function CreateNewRecord(ByVal tempId As String) As IRecord
			Return ShowContentTablePageQuery.Instance.CreateRecord(tempId)
		End Function

		''' <summary>
		''' An unknown column name counts as read-only, so the method returns True rather than
		''' failing.
		''' </summary>
		Public Shared Function isReadOnlyColumn(ByVal columnName As String) As Boolean
			Dim column As BaseColumn = GetColumn(columnName)
			If Not IsNothing(column) Then
				Return column.IsValuesReadOnly
			Else
				Return True
			End If
		End Function

		Public Shared Function GetColumn(ByVal uniqueColumnName As String) As BaseColumn
			Dim column As BaseColumn = ShowContentTablePageQuery.Instance.TableDefinition.ColumnList.GetByUniqueName(uniqueColumnName)
			Return column
		End Function

		Public Shared Sub DeleteRecord(ByVal kv As KeyValue)
			ShowContentTablePageQuery.Instance.DeleteOneRecord(kv)
		End Sub

		''' <summary>
		''' The method returns True when the load by key finishes without an exception.
		''' </summary>
		Public Shared Function DoesRecordExist(ByVal kv As KeyValue) As Boolean
			Dim recordExist As Boolean = True
			' A database error is passed on; any other exception counts as not found.
			Try
				' The KeyValue overload of GetRecord is chosen, with bMutable set to False.
				GetRecord(kv, False)
			Catch ex As System.Data.Common.DbException
				Throw
			Catch ex As Exception
				recordExist = False
			End Try
			Return recordExist
		End Function

		Public Shared Function GetRecord(ByVal id As String, ByVal bMutable As Boolean) As ShowContentTablePageRecord
			Return CType(ShowContentTablePageQuery.Instance.GetRecordData(id, bMutable), ShowContentTablePageRecord)
		End Function

		Public Shared Function GetRecord(ByVal id As KeyValue, ByVal bMutable As Boolean) As ShowContentTablePageRecord
			Return CType(ShowContentTablePageQuery.Instance.GetRecordData(id, bMutable), ShowContentTablePageRecord)
		End Function

		Public Shared Function GetPrimaryKeyColumns() As ColumnList
			' Returns Nothing when the definition has no primary key.
			If Not IsNothing(ShowContentTablePageQuery.Instance.TableDefinition.PrimaryKey) Then
				Return ShowContentTablePageQuery.Instance.TableDefinition.PrimaryKey.Columns
			Else
				Return Nothing
			End If
		End Function

		''' <summary>
		''' For a composite key given as an array, elements are matched to the primary key columns
		''' by position. For example, a two-column key with {"3", "7"} gives the first column "3"
		''' and the second "7". Any other key is converted to a string and passed to
		''' PrimaryKey.ParseValue. If there is no primary key, the result is Nothing.
		''' </summary>
		Public Shared Function GetKeyValue(ByVal key As Object) As KeyValue
			Dim kv As KeyValue = Nothing
			If Not IsNothing(ShowContentTablePageQuery.Instance.TableDefinition.PrimaryKey) Then
				Dim isCompositePrimaryKey As Boolean = False
				isCompositePrimaryKey = ShowContentTablePageQuery.Instance.TableDefinition.PrimaryKey.IsCompositeKey
				If isCompositePrimaryKey AndAlso key.GetType().IsArray Then
					kv = New KeyValue()
					Dim fullKeyString As String = ""
					Dim keyArray As Array = CType(key, Array)
					If Not IsNothing(keyArray) Then
						Dim length As Integer = keyArray.Length
						Dim pkColumns As ColumnList = ShowContentTablePageQuery.Instance.TableDefinition.PrimaryKey.Columns
						Dim pkColumn As BaseColumn
						Dim index As Integer = 0
						For Each pkColumn In pkColumns
							' If the array is shorter than the key column list, GetValue throws.
							' Extra elements are ignored.
							Dim keyString As String = CStr(keyArray.GetValue(index))
							' Virtual tables name each key element by the column's UniqueName, and
							' other tables by its InternalName.
							If ShowContentTablePageQuery.Instance.TableDefinition.TableType = BaseClasses.Data.TableDefinition.TableTypes.Virtual Then
								kv.AddElement(pkColumn.UniqueName, keyString)
							Else
								kv.AddElement(pkColumn.InternalName, keyString)
							End If
							index = index + 1
						Next pkColumn
					End If
				Else
					kv = ShowContentTablePageQuery.Instance.TableDefinition.PrimaryKey.ParseValue(CStr(key))
				End If
			End If
			Return kv
		End Function

	End Class

End Namespace
