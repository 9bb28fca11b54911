' Defines the base table class for content units: it loads the column layout and connection name
' from an XML definition, attaches a SQL adapter, and exposes five columns by position. The shared
' methods all route through ContentUnitTable.Instance. They turn raw where strings or WhereClause
' objects into filters, then ask the inherited table logic for records, counts, column values,
' statistics, exports or deletions. The column properties read TableDefinition.ColumnList by fixed
' index, so they depend on Initialize having run and on the XML keeping that column order. Key
' helpers build KeyValue objects for single or composite primary keys.
Imports Microsoft.VisualBasic
Imports BaseClasses
Imports BaseClasses.Data

Namespace Business

	<Serializable()> _
	Public Class BaseContentUnitTable
		Inherits PrimaryKeyTable


		#Region "Column Definitions"

		''' <summary>
		''' XML text describing the table's columns and connection, assigned only in the
		''' constructor.
		''' </summary>
		Readonly TableDefinitionString As String
		
	
		''' <summary>
		''' Protected, so instances come only from derived classes. The XML must be captured before
		''' Initialize is called, because Initialize parses TableDefinitionString.
		''' </summary>
		Protected Sub New()
			TableDefinitionString = ContentUnitDefinition.GetXMLString()
			Initialize()
		End Sub 
		
		
		''' <summary>
		''' Builds the metadata in a fixed order: a fresh TableDefinition is filled from the XML,
		''' and the connection name is read from the same XML and handed to a new SQL adapter. Only
		''' then are the adapter's metadata attached to the definition. An override that skips or
		''' reorders these steps leaves the column properties and queries without the state they
		''' read.
		''' </summary>
		Protected Overridable Sub Initialize()
		
			Dim tableDef As XmlTableDefinition = New XmlTableDefinition(TableDefinitionString)
			Me.TableDefinition = New TableDefinition()
			Me.TableDefinition.TableClassName = System.Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.ContentUnitTable")
			tableDef.InitializeTableDefinition(Me.TableDefinition)
			Me.ConnectionName = tableDef.GetConnectionName()
		
			Me.RecordClassName = System.Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.ContentUnitRecord")
			Me.ApplicationName = "App_Code"
			Me.DataAdapter = New CMSPro.Data.ContentUnitSqlTable()
			' DataAdapter is typed generally, so it is cast back to set the connection and
			' application name it must share with the table.
			CType(Me.DataAdapter, CMSPro.Data.ContentUnitSqlTable).ConnectionName = Me.ConnectionName
			CType(Me.DataAdapter, CMSPro.Data.ContentUnitSqlTable).ApplicationName = Me.ApplicationName
			' Done last, after the adapter exists, so the definition carries the adapter's
			' metadata.
			Me.TableDefinition.AdapterMetaData = Me.DataAdapter.AdapterMetaData
			
		End Sub 
		
		
		
		''' <summary>
		''' Columns are read by position. Indexes 0 through 4 must match the column order in the XML
		''' definition, or the cast fails or returns the wrong column.
		''' </summary>
		Public ReadOnly Property  ContentUnitIDColumn() As NumberColumn
			Get
				Return CType(Me.TableDefinition.ColumnList(0), NumberColumn)
			End Get
		End Property


		''' <summary>
		''' Each shared counterpart returns the same column object from ContentUnitTable.Instance,
		''' so no table instance is needed.
		''' </summary>
		Public Shared ReadOnly Property  ContentUnitID() As NumberColumn
			Get
				Return ContentUnitTable.Instance.ContentUnitIDColumn
			End Get
		End Property

		Public ReadOnly Property  UnitLabelColumn() As StringColumn
			Get
				Return CType(Me.TableDefinition.ColumnList(1), StringColumn)
			End Get
		End Property


		Public Shared ReadOnly Property  UnitLabel() As StringColumn
			Get
				Return ContentUnitTable.Instance.UnitLabelColumn
			End Get
		End Property

		Public ReadOnly Property  ContentUnitDefinitionIDColumn() As NumberColumn
			Get
				Return CType(Me.TableDefinition.ColumnList(2), NumberColumn)
			End Get
		End Property


		Public Shared ReadOnly Property  ContentUnitDefinitionID() As NumberColumn
			Get
				Return ContentUnitTable.Instance.ContentUnitDefinitionIDColumn
			End Get
		End Property

		Public ReadOnly Property  ContentType0Column() As NumberColumn
			Get
				Return CType(Me.TableDefinition.ColumnList(3), NumberColumn)
			End Get
		End Property


		Public Shared ReadOnly Property  ContentType0() As NumberColumn
			Get
				Return ContentUnitTable.Instance.ContentType0Column
			End Get
		End Property

		Public ReadOnly Property  LineOrderColumn() As NumberColumn
			Get
				Return CType(Me.TableDefinition.ColumnList(4), NumberColumn)
			End Get
		End Property


		Public Shared ReadOnly Property  LineOrder() As NumberColumn
			Get
				Return ContentUnitTable.Instance.LineOrderColumn
			End Get
		End Property


		#End Region
		
	#Region "Shortcut Methods"

		''' <summary>
		''' Uses no ordering and the first page with up to MAX_BATCH_SIZE rows.
		''' </summary>
		Public Shared Function GetRecords(ByVal where As String) As ContentUnitRecord()
			Return GetRecords(where, Nothing, BaseTable.MIN_PAGE_NUMBER, BaseTable.MAX_BATCH_SIZE)
		End Function

		Public Shared Function GetRecords(ByVal where As String, ByVal orderBy As OrderBy) As ContentUnitRecord()
			Return GetRecords(where, orderBy, BaseTable.MIN_PAGE_NUMBER, BaseTable.MAX_BATCH_SIZE)
		End Function

		Public Shared Function GetRecords(ByVal where As String, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As ContentUnitRecord()
			Dim qualifiedWhere As SqlFilter = Nothing
			' A null or blank string leaves the filter as Nothing, so GetRecordList gets no
			' filter. Otherwise the text is wrapped unchanged in a SqlFilter.
			If where IsNot Nothing AndAlso where.Trim() <> "" Then
				qualifiedWhere = New SqlFilter(where)
			End If
			Dim recList As System.Collections.ArrayList = ContentUnitTable.Instance.GetRecordList(qualifiedWhere, orderBy, pageIndex, pageSize)
			' The untyped ArrayList is converted to a typed array; an element that is not a
			' ContentUnitRecord makes ToArray throw.
			Return CType(recList.ToArray(GetType(ContentUnitRecord)), ContentUnitRecord())
		End Function
	
		''' <summary>
		''' Unlike the string overload, where must not be Nothing here, since GetFilter is called on
		''' it directly.
		''' </summary>
		Public Shared Function GetRecords(ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As ContentUnitRecord()
			Dim recList As System.Collections.ArrayList = ContentUnitTable.Instance.GetRecordList(where.GetFilter(), orderBy, pageIndex, pageSize)
			Return CType(recList.ToArray(GetType(ContentUnitRecord)), ContentUnitRecord())
		End Function
	
		
		Public Shared Function GetRecordCount(ByVal where As String) As Integer
			Dim qualifiedWhere As SqlFilter = Nothing
			If where IsNot Nothing AndAlso where.Trim() <> "" Then
				qualifiedWhere = New SqlFilter(where)
			End If
			' CInt throws if the count exceeds the Integer range.
			Return CInt(ContentUnitTable.Instance.GetRecordListCount(qualifiedWhere, Nothing))
		End Function
		
		Public Shared Function GetRecordCount(ByVal where As WhereClause) As Integer
			Return CInt(ContentUnitTable.Instance.GetRecordListCount(where.GetFilter(), Nothing))
		End Function
	
		Public Shared Function GetRecord(ByVal where As String) As ContentUnitRecord
			Dim orderBy As OrderBy = Nothing
			Return GetRecord(where, orderBy)
		End Function
		
		Public Shared Function GetRecord(ByVal where As String, ByVal orderBy As OrderBy) As ContentUnitRecord
			Dim qualifiedWhere As SqlFilter = Nothing
			If where IsNot Nothing AndAlso where.Trim() <> "" Then
				qualifiedWhere = New SqlFilter(where)
			End If
			' Requests only the first page at MIN_BATCH_SIZE and returns its first record, or
			' Nothing when no row matches. Without an orderBy, the database decides which row
			' comes first.
			Dim recList As System.Collections.ArrayList = ContentUnitTable.Instance.GetRecordList(qualifiedWhere, orderBy, BaseTable.MIN_PAGE_NUMBER, BaseTable.MIN_BATCH_SIZE)
			Dim record As ContentUnitRecord = Nothing
			If recList.Count > 0 Then record = CType(recList(0), ContentUnitRecord)
			Return record
		End Function
	
		''' <summary>
		''' Selects one column's values from the first page, capped at maxItems, and returns them as
		''' strings.
		''' </summary>
		Public Shared Function GetValues(ByVal col As BaseColumn, ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal maxItems As Integer) As String()
			Dim colSelection As SqlBuilderColumnSelection = New SqlBuilderColumnSelection(False, True)
			colSelection.AddColumn(col)
			Return ContentUnitTable.Instance.GetColumnValues(colSelection, where.GetFilter(), orderBy, BaseTable.MIN_PAGE_NUMBER, maxItems)
		End Function
		
		Public Shared Function GetDataTable(ByVal where As String) As System.Data.DataTable
			' Goes through GetRecords, so the same paging defaults apply before CreateDataTable
			' converts the records.
			Dim recs As ContentUnitRecord() = GetRecords(where)
			Return ContentUnitTable.Instance.CreateDataTable(recs, Nothing)
		End Function

		Public Shared Function GetDataTable(ByVal where As String, ByVal orderBy As OrderBy) As System.Data.DataTable
			Dim recs As ContentUnitRecord() = GetRecords(where, orderBy)
			Return ContentUnitTable.Instance.CreateDataTable(recs, Nothing)
		End Function
		
		Public Shared Function GetDataTable(ByVal where As String, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As System.Data.DataTable
			Dim recs As ContentUnitRecord() = GetRecords(where, orderBy, pageIndex, pageSize)
			Return ContentUnitTable.Instance.CreateDataTable(recs, Nothing)
		End Function

		Public Shared Sub DeleteRecords(ByVal where As String)
			' For a String, = Nothing is also true for an empty string. Together with the Trim
			' check, a blank filter returns without deleting, so no unfiltered delete is issued.
			If where = Nothing OrElse where.Trim = "" Then Return
			Dim qualifiedWhere As SqlFilter = New SqlFilter(where)
			ContentUnitTable.Instance.DeleteRecordList(qualifiedWhere)
		End Sub
	
		Public Shared Function Export(ByVal where As String) As String
			Dim qualifiedWhere As SqlFilter = Nothing
			If where IsNot Nothing AndAlso where.Trim() <> "" Then
				qualifiedWhere = New SqlFilter(where)
			End If
			Return ContentUnitTable.Instance.ExportRecordData(qualifiedWhere)
		End Function
		
		''' <summary>
		''' A Nothing WhereClause exports with no filter, matching the blank-string case of the
		''' other overload.
		''' </summary>
		Public Shared Function Export(ByVal where As WhereClause) As String
			Dim qualifiedWhere As BaseFilter = Nothing
			If where IsNot Nothing Then
				qualifiedWhere = where.GetFilter()
			End If
			Return ContentUnitTable.Instance.ExportRecordData(qualifiedWhere)
		End Function


		''' <summary>
		''' Builds a single-column SUM selection and returns the statistic as a string. GetCount
		''' does the same with COUNT.
		''' </summary>
		Public Shared Function GetSum(ByVal col As BaseColumn, ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String
			Dim colSelection As SqlBuilderColumnSelection = New SqlBuilderColumnSelection(False, False)
			colSelection.AddColumn(col, SqlBuilderColumnOperation.OperationType.SUM)
			Dim rtnValue As String = ContentUnitTable.Instance.GetColumnStatistics(colSelection, where.GetFilter(), orderBy, pageIndex, pageSize)
			Return rtnValue
		End Function

		Public Shared Function GetCount(ByVal col As BaseColumn, ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String
			Dim colSelection As SqlBuilderColumnSelection = New SqlBuilderColumnSelection(False, False)
			colSelection.AddColumn(col, SqlBuilderColumnOperation.OperationType.COUNT)
			Dim rtnValue As String = ContentUnitTable.Instance.GetColumnStatistics(colSelection, where.GetFilter(), orderBy, pageIndex, pageSize)
			Return rtnValue
		End Function

		Public Shared Function GetColumns() As BaseColumn()
			Return ContentUnitTable.Instance.TableDefinition.Columns
		End Function
		
		Public Shared Function GetColumnList() As ColumnList
			Return ContentUnitTable.Instance.TableDefinition.ColumnList
		End Function
		
		
		Public Shared Function CreateNewRecord() As IRecord
			Return ContentUnitTable.Instance.CreateRecord()
		End Function

		Public Shared Function CreateNewRecord(tempId As String) As IRecord
			Return ContentUnitTable.Instance.CreateRecord(tempId)
		End Function

		''' <summary>
		''' A name with no matching column counts as read-only, so unknown fields are treated as not
		''' editable.
		''' </summary>
		Public Shared Function isReadOnlyColumn(ByVal columnName As String) As Boolean
			Dim col As BaseColumn = GetColumn(columnName)
			If Not IsNothing(col) Then
				return col.IsValuesReadOnly
			Else
				return True
			End If
		End Function
		
		Public Shared Function GetColumn(ByVal uniqueColumnName As String) As BaseColumn
			Dim col As BaseColumn = ContentUnitTable.Instance.TableDefinition.ColumnList.GetByUniqueName(uniqueColumnName)
			Return col
		End Function
		
    #End Region
    #Region "Convenience Methods"

		''' <summary>
		''' The id text or KeyValue and bMutable go straight to GetRecordData, and the result is
		''' cast to ContentUnitRecord.
		''' </summary>
		Public Shared Function GetRecord(ByVal id As String, ByVal bMutable As Boolean) As ContentUnitRecord
			Return CType(ContentUnitTable.Instance.GetRecordData(id, bMutable), ContentUnitRecord)
		End Function
		
		Public Shared Function GetRecord(ByVal id As KeyValue, ByVal bMutable As Boolean) As ContentUnitRecord
			Return CType(ContentUnitTable.Instance.GetRecordData(id, bMutable), ContentUnitRecord)
		End Function
		
		''' <summary>
		''' Instance method: each value is given as a string and set on its column through
		''' SetString. Create then writes the record, and its new key is returned. ContentUnitID is
		''' not set here.
		''' </summary>
		Public Function NewRecord(ByVal UnitLabelValue As String, ByVal ContentUnitDefinitionIDValue As String, ByVal ContentType0Value As String, ByVal LineOrderValue As String) As KeyValue
			Dim newRec As IPrimaryKeyRecord = CType(Me.CreateRecord(), IPrimaryKeyRecord)		
			newRec.SetString(UnitLabelValue,UnitLabelColumn)
			newRec.SetString(ContentUnitDefinitionIDValue,ContentUnitDefinitionIDColumn)
			newRec.SetString(ContentType0Value,ContentType0Column)
			newRec.SetString(LineOrderValue,LineOrderColumn)
			newRec.Create()
			Return newRec.GetID()
		End Function 
		
		Public Shared Sub DeleteRecord(ByVal kv As KeyValue)
			ContentUnitTable.Instance.DeleteOneRecord(kv)
		End Sub
		
		''' <summary>
		''' A database error from the lookup is passed on; any other exception is reported as False.
		''' </summary>
		Public Shared Function DoesRecordExist(ByVal kv As KeyValue) As Boolean
			Dim result As Boolean = True

			Try
				GetRecord(kv, False)
			Catch ex As System.Data.Common.DbException
				Throw
			Catch ex As Exception
				result = False
			End Try

			Return result
		End Function

		Public Shared Function GetPrimaryKeyColumns() As ColumnList
			' Returns Nothing when the definition has no primary key.
			If (ContentUnitTable.Instance.TableDefinition.PrimaryKey IsNot Nothing) Then
				Return CType(ContentUnitTable.Instance.TableDefinition.PrimaryKey, BaseKey).Columns
			End If
			return Nothing
		End Function
		
		''' <summary>
		''' For a composite key given as an array, element i is paired with the i-th primary-key
		''' column. For example, {"3","12"} with two key columns gives the first column 3 and the
		''' second 12. Any other input is converted with CStr and parsed by the primary key. Without
		''' a primary key the result is Nothing.
		''' </summary>
		Public Shared Function GetKeyValue(ByVal key As Object) As KeyValue
			Dim kv As KeyValue = Nothing
			
			If (ContentUnitTable.Instance.TableDefinition.PrimaryKey IsNot Nothing) Then
				Dim isCompositeKey As Boolean = False
				isCompositeKey = CType(ContentUnitTable.Instance.TableDefinition.PrimaryKey, BaseKey).IsCompositeKey
				
				If ( isCompositeKey AndAlso key.GetType().IsArray) Then ' user has passed in the raw values of the primary key
					Dim arr As Array
					kv = New KeyValue
					Dim pkValue As String = ""
					arr = CType(key, Array)
					If (Not (arr) Is Nothing) Then
						Const firstElem As Integer = 0
						Dim arrSize As Integer = arr.Length
						Dim keyCol As BaseColumn
						Dim colList As ColumnList = CType(ContentUnitTable.Instance.TableDefinition.PrimaryKey, BaseKey).Columns
						Dim i As Integer = 0
						For Each keyCol In colList
							' The array needs at least as many elements as there are key columns,
							' or GetValue throws. CStr turns each element into text.
							Dim val As String = CStr(arr.GetValue(i))
							' Business views key their elements by UniqueName and base tables by
							' InternalName, so the KeyValue names columns the way that table type
							' does.
							If (ContentUnitTable.Instance.TableDefinition.TableType = TableDefinition.TableTypes.BUSINESSVIEW) Then
							  kv.AddElement(keyCol.UniqueName, val)
							Else
							  kv.AddElement(keyCol.InternalName, val)
						    End If
						    i = i + 1
						Next
				   End If
				Else
					kv = ContentUnitTable.Instance.TableDefinition.PrimaryKey.ParseValue(CStr(key))
				End If
			End If 
			Return kv
		End Function

	#End Region
	End Class
	
End Namespace
