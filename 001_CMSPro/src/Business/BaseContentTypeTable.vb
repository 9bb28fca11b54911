Imports System.ComponentModel

Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider

Namespace Business

''' <summary>
''' The generated superclass for the <see cref="ContentTypeTable"></see> class.
''' </summary>
''' <remarks>
''' This class is not intended to be instantiated directly.  To obtain an instance of this class, 
''' use the <see cref="ContentTypeTable.Instance"></see> property.
''' </remarks>
<SerializableAttribute()> _
Public Class BaseContentTypeTable
	Inherits PrimaryKeyTable

#Region "Shared utility methods and Factory methods "

	' Prevents direct creation of this class.  Also allows initialization code to run 
	' before the Instance property is initialized (in a derived class).
	Protected Sub New()
		' Initialize runs from the constructor body, so TableDefinitionString is already set: VB
		' runs field initializers after MyBase.New and before the rest of the constructor. A
		' derived class that overrides Initialize runs it before its own fields are initialized.
		Initialize()
	End Sub

	''' <summary>
	''' Construct the TableDefinition object for this table
	''' </summary>
	Protected Overridable Sub Initialize()

		Dim xmlDefn As XmlTableDefinition = New XmlTableDefinition(TableDefinitionString)

		' The TableDefinition must exist before InitializeTableDefinition fills it.
		Me.TableDefinition = New TableDefinition
		' tell it the name of the class that extends BaseTable
		Me.TableDefinition.TableClassName = System.Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.ContentTypeTable")

		' initialize the TableDefinition object from the xml string
		xmlDefn.InitializeTableDefinition(Me.TableDefinition)

		Me.ConnectionName = xmlDefn.GetConnectionName()
		Me.RecordClassName = System.Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.ContentTypeRecord")

		' get the standard Application name from the generated code.
		Me.ApplicationName = "App_Code"
		' The adapter receives its connection and application names before its metadata is
		' attached to the table definition.
		Me.DataAdapter = New CMSPro.Data.ContentTypeSqlTable

		' get the connection name from the table definition.
		CType(Me.DataAdapter, CMSPro.Data.ContentTypeSqlTable).ConnectionName = Me.ConnectionName

		' get the standard Application name from the generated code.
		CType(Me.DataAdapter, CMSPro.Data.ContentTypeSqlTable).ApplicationName = Me.ApplicationName

		' and associate the sql data adapter and the table definition object
		Me.TableDefinition.AdapterMetaData = Me.DataAdapter.AdapterMetaData

	End Sub

#End Region

	Public ReadOnly Property ContentTypeIDColumn() As NumberColumn

		Get
			' The index ties this property to the column order in the definition XML, and
			' ContentType0Column relies on index 1 the same way. Reordering that XML changes which
			' column each property returns.
			Return Me.TableDefinition.ColumnList(0)
		End Get
	End Property

	''' <summary>
	''' A convenience property for the column that corresponds to the ContentTypeID column so you don't have to use strings.
	''' </summary>
	Public Shared ReadOnly Property ContentTypeID() As NumberColumn

		Get
			' The shared accessor always resolves through ContentTypeTable.Instance, not through
			' the current instance.
			Return ContentTypeTable.Instance.ContentTypeIDColumn
		End Get
	End Property


	Public ReadOnly Property ContentType0Column() As StringColumn

		Get
			Return Me.TableDefinition.ColumnList(1)
		End Get
	End Property

	''' <summary>
	''' A convenience property for the column that corresponds to the ContentType column so you don't have to use strings.
	''' </summary>
	Public Shared ReadOnly Property ContentType0() As StringColumn

		Get
			Return ContentTypeTable.Instance.ContentType0Column
		End Get
	End Property


	Public Shared Function GetRecords(ByVal [where] As String) As ContentTypeRecord()
		' Without paging arguments, the read is capped at MAX_BATCH_SIZE records from the first
		' page, and the GetDataTable overloads inherit that cap.
		Return GetRecords([where], Nothing, BaseTable.MIN_PAGE_NUMBER, BaseTable.MAX_BATCH_SIZE)
	End Function

	Public Shared Function GetRecords(ByVal [where] As String, ByVal orderBy As OrderBy) As ContentTypeRecord()
		Return GetRecords([where], orderBy, BaseTable.MIN_PAGE_NUMBER, BaseTable.MAX_BATCH_SIZE)
	End Function

	Public Shared Function GetRecords(ByVal [where] As String, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As ContentTypeRecord()
		Dim filter As SqlFilter = Nothing
		' A Nothing or blank where string leaves the filter as Nothing instead of building an
		' empty SqlFilter. GetRecordCount, GetRecord and Export follow the same rule.
		If [where] IsNot Nothing AndAlso [where].Trim() <> "" Then
			filter = New SqlFilter([where])
		End If

		' get the Records for the current page only.
		Dim recList As ArrayList = ContentTypeTable.Instance.GetRecordList(filter, orderBy, pageIndex, pageSize)
		' ToArray throws if the list holds anything that is not a ContentTypeRecord.
		Dim recArray As ContentTypeRecord() = CType(recList.ToArray(GetType(ContentTypeRecord)), ContentTypeRecord())
		Return recArray
	End Function

	''' <summary>
	''' This overload calls GetFilter without a null check, so where must not be Nothing.
	''' GetRecordCount, GetValues, GetSum and GetCount share this rule.
	''' </summary>
	Public Shared Function GetRecords(ByVal [where] As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As ContentTypeRecord()

		' get the Records for the current page only.
		Dim recList As ArrayList = ContentTypeTable.Instance.GetRecordList([where].GetFilter(), orderBy, pageIndex, pageSize)
		Dim recArray As ContentTypeRecord() = CType(recList.ToArray(GetType(ContentTypeRecord)), ContentTypeRecord())
		Return recArray
	End Function

	''' <summary>
	''' Static convenience method to get the record count
	''' </summary>
	Public Shared Function GetRecordCount(ByVal [where] As String) As Integer

		Dim filter As SqlFilter = Nothing
		If [where] IsNot Nothing AndAlso [where].Trim() <> "" Then
			filter = New SqlFilter([where])
		End If

		Return ContentTypeTable.Instance.GetRecordListCount(filter, Nothing)
	End Function

	''' <summary>
	''' Static convenience method to get the record count
	''' </summary>
	Public Shared Function GetRecordCount(ByVal [where] As WhereClause) As Integer
		Return ContentTypeTable.Instance.GetRecordListCount([where].GetFilter(), Nothing)
	End Function

	''' <summary>
	''' Static convenience method to get a record
	''' </summary>
	Public Shared Shadows Function GetRecord(ByVal [where] As String) As ContentTypeRecord
		Dim orderBy As OrderBy = Nothing
		Return GetRecord([where], orderBy)
	End Function

	''' <summary>
	''' Static convenience method to get a record
	''' </summary>
	Public Shared Shadows Function GetRecord(ByVal [where] As String, ByVal orderBy As OrderBy) As ContentTypeRecord

		Dim filter As SqlFilter = Nothing
		If [where] IsNot Nothing AndAlso [where].Trim() <> "" Then
			filter = New SqlFilter([where])
		End If


		' get the Records for the current page only.
		Dim recList As ArrayList = ContentTypeTable.Instance.GetRecordList(filter, orderBy, BaseTable.MIN_PAGE_NUMBER, BaseTable.MIN_BATCH_SIZE)
		Dim rec As ContentTypeRecord = Nothing
		If recList.Count > 0 Then
			rec = CType(recList(0), ContentTypeRecord)
		End If

		Return rec

	End Function


	''' <summary>
	''' This method can be used to aggregate the values of a specified column based on 
	'''     the @Where clause.  Eg. Select Count(column) from ContentType where whereClause.
	''' </summary>
	Public Shared Function GetValues(ByVal col As BaseColumn, ByVal [where] As WhereClause, ByVal orderBy As OrderBy, ByVal maxItems As Integer) As String()

		' use AddColumnToSelect() and set distinct to true.
		Dim distinctColumnSelect As New SqlBuilderColumnSelection(False, True)
		distinctColumnSelect.AddColumn(col)
		' get the Records for the current page only.
		Return ContentTypeTable.Instance.GetColumnValues(distinctColumnSelect, [where].GetFilter(), orderBy, BaseTable.MIN_PAGE_NUMBER, maxItems)
	End Function


	Public Shared Function GetDataTable(ByVal [where] As String) As System.Data.DataTable
		Dim recArray As ContentTypeRecord() = GetRecords([where])

		Return ContentTypeTable.Instance.CreateDataTable(recArray, Nothing)
	End Function

	Public Shared Function GetDataTable(ByVal [where] As String, ByVal orderBy As OrderBy) As System.Data.DataTable

		Dim recArray As ContentTypeRecord() = GetRecords([where], orderBy)

		Return ContentTypeTable.Instance.CreateDataTable(recArray, Nothing)
	End Function

	Public Shared Function GetDataTable(ByVal [where] As String, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As System.Data.DataTable

		Dim recArray As ContentTypeRecord() = GetRecords([where], orderBy, pageIndex, pageSize)

		Return ContentTypeTable.Instance.CreateDataTable(recArray, Nothing)
	End Function


	''' <summary>
	'''  Deletes a list of records based on some filter criteria. 
	''' </summary>
	Public Shared Sub DeleteRecords(ByVal [where] As String)

		' For strings, = Nothing is also true for "", and Trim also catches whitespace, so an
		' empty filter returns without deleting anything.
		If [where] = Nothing OrElse [where].Trim() = "" Then
			' Dont delete ALL the records....
			Return
		End If

		Dim filter As New SqlFilter([where])
		ContentTypeTable.Instance.DeleteRecordList(filter)
	End Sub


	''' <summary>
	''' An override for BaseTable.Export() that takes a String with a where clause instead of a WhereClause
	''' </summary>
	Public Shared Function Export(ByVal [where] As String) As String

		Dim filter As SqlFilter = Nothing
		If [where] IsNot Nothing AndAlso [where].Trim() <> "" Then
			filter = New SqlFilter([where])
		End If

		Return ContentTypeTable.Instance.ExportRecordData(filter)
	End Function

	''' <summary>
	''' A convenience method for BaseTable.Export(WhereClause)
	''' </summary>
	Public Shared Function Export(ByVal [where] As WhereClause) As String
		Dim theFilter As BaseFilter = Nothing
		' Unlike the other WhereClause overloads, this one accepts Nothing and passes a Nothing
		' filter.
		If [where] IsNot Nothing Then
			theFilter = [where].GetFilter()
		End If
		Return ContentTypeTable.Instance.ExportRecordData(theFilter)
	End Function


	''' <summary>
	''' Gets the sum for a specified column from all records on a given filter 
	''' </summary>
	Public Shared Function GetSum(ByVal col As BaseColumn, ByVal [where] As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String
		' The second argument is False here, unlike the distinct selection in GetValues. The
		' result comes back as a String.
		Dim selection As New SqlBuilderColumnSelection(False, False)
		selection.AddColumn(col, SqlBuilderColumnOperation.OperationType.SUM)
		Dim sum As String = ContentTypeTable.Instance.GetColumnStatistics(selection, [where].GetFilter(), orderBy, pageIndex, pageSize)
		Return sum
	End Function


	''' <summary>
	''' Gets the count for a specified column from all records on a given filter 
	''' </summary>
	Public Shared Function GetCount(ByVal col As BaseColumn, ByVal [where] As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String
		Dim selection As New SqlBuilderColumnSelection(False, False)
		selection.AddColumn(col, SqlBuilderColumnOperation.OperationType.COUNT)
		Dim count As String = ContentTypeTable.Instance.GetColumnStatistics(selection, [where].GetFilter(), orderBy, pageIndex, pageSize)
		Return count
	End Function


	Public Shared Function GetColumns() As BaseColumn()
		Return ContentTypeTable.Instance.TableDefinition.Columns
	End Function

	Public Shared Function GetColumnList() As ColumnList
		Return ContentTypeTable.Instance.TableDefinition.ColumnList
	End Function

	''' <summary>
	''' Creates a record that can be added to this table.
	''' </summary>
	Public Shared Function CreateNewRecord() As IRecord
		Return ContentTypeTable.Instance.CreateRecord()
	End Function

	''' <summary>
	''' Creates a record that can be added to this table.
	''' </summary>
	Public Shared Function CreateNewRecord(tempId As String) As IRecord
		Return ContentTypeTable.Instance.CreateRecord(tempId)
	End Function

	Public Shared Function isReadOnlyColumn(ByVal columnName As String) As Boolean
		Dim col As BaseColumn = GetColumn(columnName)
		' An unknown column name counts as read-only, so callers never write to a column that
		' cannot be found.
		If Not IsNothing(col) Then
			Return col.IsValuesReadOnly
		Else
			Return True
		End If
	End Function

	Public Shared Function GetColumn(ByVal uniqueColumnName As String) As BaseColumn
		Dim myCol As BaseColumn = ContentTypeTable.Instance.TableDefinition.ColumnList.GetByUniqueName(uniqueColumnName)
		Return myCol
	End Function

	''' <summary>
	''' Returns a record object for the given id.
	''' </summary>
	''' <param name="id">A pipe separated list of the column values.</param>
	''' <returns></returns>
	Public Shared Shadows Function GetRecord(ByVal id As String, ByVal bMutable As Boolean) As ContentTypeRecord
		Return CType(ContentTypeTable.Instance.GetRecordData(id, bMutable), ContentTypeRecord)
	End Function

	''' <summary>
	''' Returns a record object for the given id.
	''' </summary>
	''' <param name="id">A pipe separated list of the column values.</param>
	''' <returns></returns>
	Public Shared Shadows Function GetRecord(ByVal id As KeyValue, ByVal bMutable As Boolean) As ContentTypeRecord
		Return CType(ContentTypeTable.Instance.GetRecordData(id, bMutable), ContentTypeRecord)
	End Function

	''' <summary>
	''' Creates a new record in the underlying database and returns a <see cref="KeyValue"></see> object 
	''' for the newly created record.
	''' </summary>
	''' <param name="ContentTypeIDValue"></param>
	''' <param name="ContentType0Value"></param>
	Public Function NewRecord(ByVal ContentTypeIDValue As String, ByVal ContentType0Value As String) As KeyValue

		Dim params As IPrimaryKeyRecord = Me.CreateRecord()
		' Both values go in as strings, including the numeric ID, and the column does the
		' conversion.
		params.SetString(ContentTypeIDValue, Me.ContentTypeIDColumn)
		params.SetString(ContentType0Value, Me.ContentType0Column)


		' Create must come before GetID so that the returned key is that of the stored row.
		params.Create()

		Return params.GetID()
	End Function


	Public Shared Sub DeleteRecord(ByVal kv As KeyValue)
		ContentTypeTable.Instance.DeleteOneRecord(kv)
	End Sub

	Public Shared Function DoesRecordExist(ByVal kv As KeyValue) As Boolean
		' A database error from the lookup is passed on; any other exception makes this return False.
		Dim result As Boolean = True
		Try
			GetRecord(kv, False)
		Catch e As System.Data.Common.DbException
			Throw
		Catch e As Exception
			result = False
		End Try
		Return result
	End Function

	''' <summary>
	''' Returns a clone of the Primary Key columns
	''' </summary>
	''' <remarks></remarks>
	Public Shared Function GetPrimaryKeyColumns() As ColumnList
		' Returns Nothing when the table defines no primary key.
		If Not IsNothing(ContentTypeTable.Instance.TableDefinition.PrimaryKey) Then
			Return DirectCast(ContentTypeTable.Instance.TableDefinition.PrimaryKey, BaseKey).Columns
		Else
			Return Nothing
		End If
	End Function

	''' <summary>
	''' This funciton returns a KeyValue object that represents the Primary Key Object.
	''' </summary>
	''' <param name="key">This param could be a KeyValue, string or object array representing 
	'''   the values in the Primary Key Columns
	''' </param>
	''' <returns></returns>
	Public Shared Function GetKeyValue(ByVal key As Object) As KeyValue
		Dim result As KeyValue = Nothing
		If Not IsNothing(ContentTypeTable.Instance.TableDefinition.PrimaryKey) Then
			Dim keyIsComposite As Boolean = False
			keyIsComposite = DirectCast(ContentTypeTable.Instance.TableDefinition.PrimaryKey, BaseKey).IsCompositeKey
			' Array keys are matched to the primary key columns by position. For example, key
			' columns (A, B) and the array {"3", "7"} give A=3 and B=7. An array shorter than the
			' column list makes GetValue throw, and a Nothing key throws on GetType here when the
			' key is composite.
			If keyIsComposite AndAlso key.GetType().IsArray Then
				result = New BaseClasses.Data.KeyValue()
				Dim log As String = ""
				Dim id As System.Array = CType(key, System.Array)
				If Not IsNothing(id) Then
					Dim numItems As Integer = id.Length
					Dim inx As Integer = 0
					For Each col As BaseColumn In DirectCast(ContentTypeTable.Instance.TableDefinition.PrimaryKey, BaseKey).Columns
						Dim val As String = CType(id.GetValue(inx), String)
						' Virtual tables key their elements by UniqueName and stored tables by
						' InternalName, so the KeyValue matches what the table expects.
						If (ContentTypeTable.Instance.TableDefinition.TableType = BaseClasses.Data.TableDefinition.TableTypes.Virtual) Then
							result.AddElement(col.UniqueName, val)
						Else
							result.AddElement(col.InternalName, val)
						End If
						inx = inx + 1
					Next
				End If
			Else
				' A non-array key, or any key on a non-composite primary key, is converted with
				' CStr and parsed by the key definition.
				result = ContentTypeTable.Instance.TableDefinition.PrimaryKey.ParseValue(CStr(key))
			End If
		End If
		Return result
	End Function


#Region "Embedded Table Definition Xml String"

	''' <summary>
	''' This initializer must stay an instance field initializer, because it has to run before
	''' Initialize reads it from the constructor.
	''' </summary>
	Private ReadOnly TableDefinitionString As String = ContentTypeDefinition.GetXMLString()

#End Region
End Class
End Namespace

Namespace Data

''' <summary>
''' The class ContentUnitDefinitionTablePage works as a subclass for ContentUnitDefinitionTablePageSqlQuery.
''' All the query functionality is retrieved from ContentUnitDefinitionTablePageSqlQuery
''' </summary>
Public Class ContentUnitDefinitionTablePageSqlQuery
	Inherits BaseContentUnitDefinitionTablePageSqlQuery

	''' <summary>
	''' All query behaviour comes from the base class, and this constructor only forwards to it.
	''' </summary>
	Public Sub New()
		MyBase.New()
	End Sub


End Class
End Namespace
