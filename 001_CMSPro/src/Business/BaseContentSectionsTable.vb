#Region " Imports "

Imports System
Imports System.Collections
Imports System.Collections.Generic

Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider

Imports CMSPro.Business
Imports CMSPro.Data


#End Region

  
Namespace Business

#Region " BaseContentSectionsTable "

''' <summary>
''' The generated superclass for the <see cref="ContentSectionsTable"></see> class.
''' </summary>
''' <remarks>
''' This class is not intended to be instantiated directly.  To obtain an instance of this class, 
''' use the methods of the <see cref="ContentSectionsTable"></see> class.
''' </remarks>
''' <seealso cref="ContentSectionsTable"></seealso>

<Serializable()> _
Public Class BaseContentSectionsTable
	Inherits PrimaryKeyTable
    ''' <summary>
    ''' Instance field initializers run before the rest of the constructor body, so this string is
    ''' already set when New calls Initialize.
    ''' </summary>
    Private ReadOnly TableDefinitionString As String = ContentSectionsDefinition.GetXMLString()
	
#Region " Constructors "

		protected Sub New()
	
		' Initialize is Overridable and runs from the constructor, so an override in a subclass
		' runs before that subclass's own field initializers.
		Initialize()
	End Sub

	''' <summary>
	''' Initializes the Data Adapter and Table Definition objects.
	''' </summary>
	Protected Overridable Sub Initialize()
		Dim xmlTableDef As XmlTableDefinition = New XmlTableDefinition(TableDefinitionString)
		
		Me.TableDefinition = New TableDefinition
		' These are plain strings qualified with App_Code, so renaming ContentSectionsTable or
		' ContentSectionsRecord means changing them by hand.
		Me.TableDefinition.TableClassName = System.Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.ContentSectionsTable")
		' The TableDefinition must exist before the XML fills it. The connection name is read from
		' the XML only after that, and the adapter below gets it afterwards.
		xmlTableDef.InitializeTableDefinition(Me.TableDefinition)
		Me.ConnectionName = xmlTableDef.GetConnectionName()
		Me.RecordClassName = System.Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.ContentSectionsRecord")
		Me.ApplicationName = "App_Code"

		' The adapter gets the same connection and application name as the table, so both use the
		' connection named in the XML definition.
		DataAdapter = New CMSPro.Data.ContentSectionsSqlTable()
		CType(DataAdapter, CMSPro.Data.ContentSectionsSqlTable).ConnectionName = Me.ConnectionName
		CType(DataAdapter, CMSPro.Data.ContentSectionsSqlTable).ApplicationName = Me.ApplicationName
		' This runs last, once the adapter exists, so the table definition carries the adapter's
		' metadata.
		Me.TableDefinition.AdapterMetaData = DataAdapter.AdapterMetaData
	End Sub

	
#End Region
	
#Region " Public Properties "

		Public ReadOnly Property ContentSectionIDColumn() As BaseClasses.Data.NumberColumn
		Get
	
			' Columns are fetched by position. Indexes 0 to 3 follow the column order of the XML
			' definition, and the cast fails if that order or a column type changes.
			Return CType(MyBase.TableDefinition.ColumnList(0), BaseClasses.Data.NumberColumn)
				
		End Get
		End Property

	Public Shared ReadOnly Property ContentSectionID() As NumberColumn
	Get
		' The shared accessors resolve through ContentSectionsTable.Instance, so they reflect that
		' object's table definition.
		Return ContentSectionsTable.Instance.ContentSectionIDColumn
	End Get
	End Property

		Public ReadOnly Property ProjectIDColumn() As BaseClasses.Data.NumberColumn
		Get
	
			Return CType(MyBase.TableDefinition.ColumnList(1), BaseClasses.Data.NumberColumn)
				
		End Get
		End Property

	Public Shared ReadOnly Property ProjectID() As NumberColumn
	Get
		Return ContentSectionsTable.Instance.ProjectIDColumn
	End Get
	End Property

		Public ReadOnly Property SectionNameColumn() As BaseClasses.Data.StringColumn
		Get
	
			Return CType(MyBase.TableDefinition.ColumnList(2), BaseClasses.Data.StringColumn)
				
		End Get
		End Property

	Public Shared ReadOnly Property SectionName() As StringColumn
	Get
		Return ContentSectionsTable.Instance.SectionNameColumn
	End Get
	End Property

		Public ReadOnly Property ContentOwnerColumn() As BaseClasses.Data.NumberColumn
		Get
	
			Return CType(MyBase.TableDefinition.ColumnList(3), BaseClasses.Data.NumberColumn)
				
		End Get
		End Property

	Public Shared ReadOnly Property ContentOwner() As NumberColumn
	Get
		Return ContentSectionsTable.Instance.ContentOwnerColumn
	End Get
	End Property

	
#End Region

#Region "Convenience methods to get/set values of fields"


	''' <summary>
	''' Creates an array of <see cref="ContentSectionsRecord"></see> objects from the database
	''' based on the given WHERE clause.
	''' </summary>
	''' <seealso cref="GetRecords(String, OrderBy, Integer, Integer)"></seealso>
	Public Shared Overloads Function [GetRecords](ByVal [where] As String) As ContentSectionsRecord()
		' Reads only the first page, so at most MAX_BATCH_SIZE records come back.
		Return GetRecords([where], Nothing, MIN_PAGE_NUMBER, MAX_BATCH_SIZE)
	End Function

	''' <summary>
	''' Creates an array of <see cref="ContentSectionsRecord"></see> objects from the database
	''' based on the given WHERE clause and sort order.
	''' </summary>
	''' <seealso cref="GetRecords(String, OrderBy, Integer, Integer)"></seealso>
	Public Shared Overloads Function [GetRecords](ByVal [where] As String, ByVal orderBy As OrderBy) As ContentSectionsRecord()
		Return GetRecords([where], orderBy, MIN_PAGE_NUMBER, MAX_BATCH_SIZE)
	End Function

	''' <summary>
	''' Creates an array of <see cref="ContentSectionsRecord"></see> objects from the database
	''' based on the given parameters.  This function is useful for building optimized pagable lists
	''' of records.
	''' </summary>
	''' <param name="where">The WHERE clause for the SQL statement.</param>
	''' <param name="orderBy">The ORDER BY clause for the SQL statement.</param>
	''' <param name="pageIndex">The page of records to be returned.</param>
	''' <param name="pageSize">The maximum number of records on a page.</param>
	''' <seealso cref="GetRecords(String, OrderBy, Integer, Integer)"></seealso>
	Public Shared Overloads Function [GetRecords](ByVal [where] As String, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As ContentSectionsRecord()
		
		Dim wc As SqlFilter = Nothing
		' A Nothing, empty or whitespace-only clause leaves wc as Nothing, so no filter is passed
		' rather than an empty one.
		If Not [where] Is Nothing AndAlso [where].Trim <> "" Then
			wc = New SqlFilter([where])
		End If
		
		Dim recList As ArrayList = ContentSectionsTable.Instance.GetRecordList(wc, orderBy, pageIndex, pageSize)
		' ToArray with the record type gives a typed array. An empty list gives a zero-length
		' array, never Nothing.
		Dim recArr As ContentSectionsRecord() = CType(recList.ToArray(GetType(ContentSectionsRecord)), ContentSectionsRecord())
		Return recArr
	End Function

	''' <summary>
	''' Creates an array of <see cref="ContentSectionsRecord"></see> objects from the database
	''' based on the given parameters.  This function is useful for building optimized pagable lists
	''' of records.
	''' </summary>
	''' <param name="where">The WHERE clause for the SQL statement.</param>
	''' <param name="orderBy">The ORDER BY clause for the SQL statement.</param>
	''' <param name="pageIndex">The page of records to be returned.</param>
	''' <param name="pageSize">The maximum number of records on a page.</param>
	''' <seealso cref="GetRecords(String, OrderBy, Integer, Integer)"></seealso>
	Public Shared Overloads Function [GetRecords](ByVal [where] As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As ContentSectionsRecord()
		
		' where must not be Nothing, because GetFilter is called on it without a check.
		Dim recList As ArrayList = ContentSectionsTable.Instance.GetRecordList([where].GetFilter(), orderBy, pageIndex, pageSize)
		Dim recArr As ContentSectionsRecord() = CType(recList.ToArray(GetType(ContentSectionsRecord)), ContentSectionsRecord())
		Return recArr
	End Function

	''' <summary>
	''' Gets the number of records returned by the given where clause from the database.
	''' </summary>
	Public Shared Function GetRecordCount(ByVal [where] As String) As Integer
		Dim wc As SqlFilter = Nothing
		If Not [where] Is Nothing AndAlso [where].Trim <> "" Then
			wc = New SqlFilter([where])
		End If
		' No ORDER BY is passed because ordering does not change a count.
		Return CType(ContentSectionsTable.Instance.GetRecordListCount(wc, Nothing), Integer)
	End Function

	''' <summary>
	''' Gets the number of records returned by the given where clause from the database.
	''' </summary>
	Public Shared Function GetRecordCount(ByVal [where] As WhereClause) As Integer
		Return CType(ContentSectionsTable.Instance.GetRecordListCount([where].GetFilter(), Nothing), Integer)
	End Function
	
	''' <summary>
	''' Creates a <see cref="ContentSectionsRecord"></see> record based on the given
	''' WHERE clause.
	''' </summary>
	''' <seealso cref="GetRecord(String, OrderBy)"></seealso>
	Public Shared Overloads Function [GetRecord](ByVal [where] As String) As ContentSectionsRecord
		
		Dim orderBy As OrderBy = Nothing
		
		
		Return GetRecord([where], orderBy)
	End Function

	''' <summary>
	''' Creates a <see cref="ContentSectionsRecord"></see> record based on the given
	''' WHERE clause.
	''' </summary>
	''' <seealso cref="GetRecord(String, OrderBy)"></seealso>
	Public Shared Overloads Function [GetRecord](ByVal [where] As String, ByVal orderBy As OrderBy) As ContentSectionsRecord
		
		Dim wc As SqlFilter = Nothing
		If Not [where] Is Nothing AndAlso [where].Trim <> "" Then
			wc = New SqlFilter([where])
		End If
		
		' Only the first page of MIN_BATCH_SIZE rows is read. When several rows match, the first
		' under orderBy is returned, and Nothing when none match.
		Dim recList As ArrayList = ContentSectionsTable.Instance.GetRecordList(wc, orderBy, MIN_PAGE_NUMBER, MIN_BATCH_SIZE)
		
		Dim rec As ContentSectionsRecord = Nothing
		If recList.Count > 0 Then
			rec = CType(recList(0), ContentSectionsRecord)
		End If
		
		Return rec
	End Function

	Public Shared Function GetValues(ByVal col As BaseColumn, ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal maxItems As Integer) As String()
		Dim selectList As New SqlBuilderColumnSelection(False, True)
		selectList.AddColumn(col)
		' maxItems is the page size of the first page, which caps how many values come back. where
		' must not be Nothing.
		Return ContentSectionsTable.Instance.GetColumnValues(selectList, where.GetFilter(), orderBy, MIN_PAGE_NUMBER, maxItems)
	End Function	

	''' <summary>
	''' Deletes records from the database by a given WHERE clause.
	''' </summary>
	''' <param name="where">The WHERE clause for the SQL.</param>
	Public Shared Sub DeleteRecords(ByVal [where] As String)
		
		'Don't execute query if WHERE clause is missing
		If where = Nothing OrElse where.Trim() = "" Then
			' A blank clause deletes nothing. Without this return, DeleteRecordList would be
			' called with a Nothing filter. In VB, where = Nothing is also true for an empty
			' string.
			Return
		End If 
		Dim wc As SqlFilter = Nothing
		If Not [where] Is Nothing AndAlso [where].Trim <> "" Then
			wc = New SqlFilter([where])
		End If
		ContentSectionsTable.Instance.DeleteRecordList(wc)
	End Sub

	''' <summary>
	''' Gets a data table from the given WHERE clause.
	''' </summary>
	Public Shared Function GetDataTable(ByVal [where] As String) As DataTable
		Dim recList As ContentSectionsRecord() = ContentSectionsTable.GetRecords([where])
		' Without paging arguments this holds at most MAX_BATCH_SIZE rows, the same as
		' GetRecords(String).
		Return ContentSectionsTable.Instance.CreateDataTable(recList, Nothing)
	End Function

	''' <summary>
	''' Gets a data table from the given WHERE clause and sort order.
	''' </summary>
	Public Shared Function GetDataTable(ByVal [where] As String, ByVal orderBy As OrderBy) As DataTable
		Dim recList As ContentSectionsRecord() = ContentSectionsTable.GetRecords([where], orderBy)
		Return ContentSectionsTable.Instance.CreateDataTable(recList, Nothing)
	End Function

	''' <summary>
	''' Gets a data table from the given parameters.
	''' </summary>
	''' <seealso cref="GetDataTable(String, OrderBy, Integer, Integer)"></seealso>
	Public Shared Function GetDataTable(ByVal [where] As String, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As DataTable
		Dim recList As ContentSectionsRecord() = ContentSectionsTable.GetRecords([where], orderBy, pageIndex, pageSize)
		Return ContentSectionsTable.Instance.CreateDataTable(recList, Nothing)
	End Function

	''' <summary>
	''' Gets a tab-delimited string that contain the data 
	'''	selected  by the <see cref="ContentSectionsRecord">records</see> in the given WHERE clause.
	''' </summary>
	''' <remarks>
	''' Each row in the string will be a tab-delimited list of values for each field in the 
	''' <see cref="ContentSectionsRecord"></see> object.  The first row will contain the list name of each field.
	''' </remarks>
	''' <seealso cref="ContentSectionsRecord"></seealso>
	''' <seealso cref="BaseTable.ExportRecordData"></seealso>
	Public Shared Function Export(ByVal [where] As String) As String
		
		Dim wc As SqlFilter = Nothing
		If Not [where] Is Nothing AndAlso [where].Trim <> "" Then
			wc = New SqlFilter([where])
		End If
		Return ContentSectionsTable.Instance.ExportRecordData(wc)
	End Function

	''' <summary>
	''' Gets a tab-delimited string that contain the data 
	'''	selected  by the <see cref="ContentSectionsRecord">records</see> in the given WHERE clause.
	''' </summary>
	''' <remarks>
	''' Each row in the string will be a tab-delimited list of values for each field in the 
	''' <see cref="ContentSectionsRecord"></see> object.  The first row will contain the list name of each field.
	''' </remarks>
	''' <seealso cref="ContentSectionsRecord"></seealso>
	''' <seealso cref="BaseTable.ExportRecordData"></seealso>
	Public Shared Function Export(ByVal [where] As WhereClause) As String
		Dim w As BaseFilter = Nothing
		' Unlike the other WhereClause overloads, Nothing is accepted here and passes no filter to
		' ExportRecordData.
		If Not [where] Is Nothing Then
			w = [where].GetFilter()
		End If
		Return ContentSectionsTable.Instance.ExportRecordData(w)
	End Function

	Public Shared Function GetSum(ByVal col As BaseColumn, ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String
		Dim selectList As New SqlBuilderColumnSelection(False, False)
		selectList.AddColumn(col, SqlBuilderColumnOperation.OperationType.Sum)
		' The sum comes back as a string. where must not be Nothing.
		Dim result As String = ContentSectionsTable.Instance.GetColumnStatistics(selectList, where.GetFilter(), orderBy, pageIndex, pageSize)
		Return result
	End Function

	Public Shared Function GetCount(ByVal col As BaseColumn, ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String
		Dim selectList As New SqlBuilderColumnSelection(False, False)
		selectList.AddColumn(col, SqlBuilderColumnOperation.OperationType.Count)
		' The count comes back as a string. where must not be Nothing.
		Dim result As String = ContentSectionsTable.Instance.GetColumnStatistics(selectList, where.GetFilter(), orderBy, pageIndex, pageSize)
		Return result
	End Function


	''' <summary>
	''' Gets the columns in this table.
	''' </summary>
	Public Shared Function [GetColumns]() As BaseColumn()
		Return ContentSectionsTable.Instance.TableDefinition.Columns
	End Function

	''' <summary>
	''' Gets the columns in this table.
	''' </summary>
	Public Shared Function [GetColumnList]() As ColumnList
		Return ContentSectionsTable.Instance.TableDefinition.ColumnList
	End Function
	
	''' <summary>
	''' Creates a new record and marks it as a new record in the database.
	''' </summary>
	Public Shared Function [CreateNewRecord]() As IRecord
		Return ContentSectionsTable.Instance.CreateRecord()
	End Function

	''' <summary>
	''' Creates a new record and marks it as a new record in the database.
	''' </summary>
	Public Shared Function [CreateNewRecord](ByVal tempId As String) As IRecord
		Return ContentSectionsTable.Instance.CreateRecord(tempId)
	End Function

	''' <summary>
	''' Returns true if the value is read only so it cannot be edited.
	''' </summary>
	Public Shared Function [isReadOnlyColumn](ByVal columnName As String) As Boolean

		' An unknown column name counts as read-only, so an unresolved column is never offered for
		' editing.
		Dim col As BaseColumn = GetColumn(columnName)
		If Not IsNothing(col) Then
			Return col.IsValuesReadOnly
		Else
			Return True	
		End If
	End Function

	''' <summary>
	''' Gets a column object by the given name.
	''' </summary>
	Public Shared Function [GetColumn](ByVal uniqueColumnName As String) As BaseColumn		
		
		Dim col As BaseColumn = ContentSectionsTable.Instance.TableDefinition.ColumnList.GetByUniqueName(uniqueColumnName)
		Return col
	End Function
	
	Public Shared Overloads Function [GetRecord](ByVal id As String, ByVal bMutable As Boolean) As ContentSectionsRecord
		Return CType(ContentSectionsTable.Instance.GetRecordData(id, bMutable), ContentSectionsRecord)
	End Function

	Public Shared Overloads Function [GetRecord](ByVal id As KeyValue, ByVal bMutable As Boolean) As ContentSectionsRecord
		Return CType(ContentSectionsTable.Instance.GetRecordData(id, bMutable), ContentSectionsRecord)
	End Function


	Public Function [NewRecord](ByVal ProjectIDValue As String, ByVal SectionNameValue As String, ByVal ContentOwnerValue As String) As KeyValue
		' ContentSectionID is not set here. The key is read with GetID only after Create has run.
		Dim newRec As IPrimaryKeyRecord = CType(CreateRecord(), IPrimaryKeyRecord)
				
		' All values arrive as strings and go through SetString, including the numeric ProjectID
		' and ContentOwner.
		newRec.SetString(ProjectIDValue, Me.ProjectIDColumn)
		newRec.SetString(SectionNameValue, Me.SectionNameColumn)
		newRec.SetString(ContentOwnerValue, Me.ContentOwnerColumn)
		
		newRec.Create()
		Dim result As KeyValue = newRec.GetID()
		Return result
	End Function

	Public Shared Sub [DeleteRecord](ByVal kv As KeyValue)
		ContentSectionsTable.Instance.DeleteOneRecord(kv)
	End Sub

	''' <summary>
	''' Tests if a record exists in the database based on the primary key.
	''' </summary>
	''' <remarks>The values of any required field can be used to test for existence.</remarks>
	Public Shared Overloads Function [DoesRecordExist](ByVal kv As KeyValue) As Boolean
		Dim exists As Boolean = True

		' A database error from GetRecord is passed on; any other exception makes this return False.
		Try
			GetRecord(kv, False)
		Catch ex As System.Data.Common.DbException
			Throw
		Catch ex As Exception
			exists = False
		End Try
		Return exists
	End Function

	''' <summary>
	''' Gets the primary key column from the table definition.
	''' </summary>
	Public Shared Function GetPrimaryKeyColumns() As ColumnList
		If Not IsNothing(ContentSectionsTable.Instance.TableDefinition.PrimaryKey) Then
			Return ContentSectionsTable.Instance.TableDefinition.PrimaryKey.Columns
		Else
			Return Nothing
		End If
	End Function

	Public Shared Function GetKeyValue(ByVal key As Object) As KeyValue
		Dim kv As KeyValue = Nothing
		' When the definition has no primary key, Nothing is returned.
		If Not IsNothing(ContentSectionsTable.Instance.TableDefinition.PrimaryKey) Then
			Dim isCompositeKey As Boolean = False
			isCompositeKey = CType(ContentSectionsTable.Instance.TableDefinition.PrimaryKey, BaseClasses.Data.BaseKey).IsCompositeKey
			' Only a composite key passed as an array is split per column. Anything else goes
			' through CStr and is parsed as one key string.
			If isCompositeKey AndAlso key.GetType.IsArray Then
				' is a composite key and an array was passed...
				kv = New KeyValue()
				Dim tmp As String = ""
				Dim ar As Array = CType(key, Array)
				If Not IsNothing(ar) Then
					Dim len As Integer = ar.Length
					Dim columns As ColumnList = CType(ContentSectionsTable.Instance.TableDefinition.PrimaryKey, BaseClasses.Data.BaseKey).Columns
					Dim i As Integer = 0
					Dim col As BaseClasses.Data.BaseColumn
					Dim idx As String
					For Each col In columns
						' Array elements map to key columns by position. For key columns (A, B)
						' and key {"3", "7"}, A gets "3" and B gets "7". An array shorter than the
						' column list throws.
						idx = CStr(ar.GetValue(i))
						' Views key their elements by UniqueName, tables by InternalName.
						If ContentSectionsTable.Instance.TableDefinition.TableType = BaseClasses.Data.TableDefinition.TableTypes.View Then
							kv.AddElement(col.UniqueName, idx)
						Else
							kv.AddElement(col.InternalName, idx)
						End If
						i += 1
					Next col
				End If
			Else
				kv = ContentSectionsTable.Instance.TableDefinition.PrimaryKey.ParseValue(CStr(key))
			End If
		End If
		Return kv
	End Function

#End Region

End Class

#End Region


End Namespace
