Imports System.Math
Namespace Business

''' <summary>
''' The generated superclass for the <see cref="ProjectsTable"></see> class.
''' </summary>
''' <remarks>
''' This class is not intended to be instantiated directly.  To obtain an instance of this class, 
''' use the methods of the <see cref="ProjectsTable"></see> class.
''' </remarks>
''' <seealso cref="ProjectsTable"></seealso>

<Serializable()> _
Public Class BaseProjectsTable
	Inherits BaseClasses.Data.PrimaryKeyTable
	
	''' <summary>
	''' Initialize builds the table definition, so no column property or query works until the
	''' constructor has run.
	''' </summary>
	Protected Sub New()
		Initialize()
	End Sub
	
    ' This holds the XML string that defines the table.
    Private ReadOnly TableDefinitionString As String = ProjectsDefinition.GetXMLString()
	
	
	' This initializes the table.
	Protected Overridable Sub Initialize() 
		' TableDefinitionString is a field initializer, so it is already set when the constructor
		' calls Initialize. The definition is parsed from that XML.
		Dim definition As New BaseClasses.Data.XmlTableDefinition(TableDefinitionString)
		Me.TableDefinition = New BaseClasses.Data.TableDefinition()
		' The class name is qualified with the App_Code assembly, where ProjectsTable lives.
		Me.TableDefinition.TableClassName = System.Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.ProjectsTable")
		' This fills ColumnList and the other metadata that the column properties and the
		' ConnectionName line below depend on, so it must run first.
		definition.InitializeTableDefinition(Me.TableDefinition)
		
		Me.ConnectionName = definition.GetConnectionName()
		Me.RecordClassName = System.Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.ProjectsRecord")
		
		Me.ApplicationName = "App_Code"
        ' The adapter gets the same connection and application names as the table, so both use one
        ' database connection.
        Me.DataAdapter = New CMSPro.Data.ProjectsSqlTable()
		DirectCast(Me.DataAdapter, CMSPro.Data.ProjectsSqlTable).ConnectionName = Me.ConnectionName
		DirectCast(Me.DataAdapter, CMSPro.Data.ProjectsSqlTable).ApplicationName = Me.ApplicationName
		' This must follow the creation of the adapter; before that, DataAdapter has no
		' AdapterMetaData to copy.
		Me.TableDefinition.AdapterMetaData = Me.DataAdapter.AdapterMetaData
	End Sub
	
	
	
	''' <summary>
	'''  The column representing the Primary Key.
	''' </summary>
	''' <value>The class representing the SQL <b>Int</b></value>
	Public ReadOnly Property ProjectIDColumn() As BaseClasses.Data.NumberColumn
		Get
			' Columns are taken by position in ColumnList, so indexes 0 to 3 must match the column
			' order in the XML definition: ProjectID, ProjectName, CMSHeading, ProjectURL. If that
			' order changes, these casts throw InvalidCastException or return the wrong column.
			Return DirectCast((CType(Me.TableDefinition.ColumnList(0), BaseClasses.Data.NumberColumn)), BaseClasses.Data.NumberColumn)
		end get
	End Property
	
	''' <summary>
	'''  The column representing the Primary Key.
	''' </summary>
	''' <value>The class representing the SQL <b>Int</b></value>
	Public Shared ReadOnly Property  ProjectID() As BaseClasses.Data.NumberColumn
		Get
			' All shared accessors go through the single ProjectsTable.Instance, so they share one
			' table definition.
			Return ProjectsTable.Instance.ProjectIDColumn
		End Get
	End Property
	
	''' <summary>
	'''  The column that represents the 'Project Name' field.
	''' </summary>
	''' <value>The class representing the SQL <b>VarChar</b></value>
	Public ReadOnly Property ProjectNameColumn() As BaseClasses.Data.StringColumn
		Get
            Return DirectCast((CType(Me.TableDefinition.ColumnList(1), BaseClasses.Data.StringColumn)), BaseClasses.Data.StringColumn)
		end get
	End Property
	
	''' <summary>
	'''  The column that represents the 'Project Name' field.
	''' </summary>
	''' <value>The class representing the SQL <b>VarChar</b></value>
	Public Shared ReadOnly Property  ProjectName() As BaseClasses.Data.StringColumn
		Get
			Return ProjectsTable.Instance.ProjectNameColumn
		End Get
	End Property
	
	''' <summary>
	'''  The column that represents the 'CMS Heading' field.
	''' </summary>
	''' <value>The class representing the SQL <b>VarChar</b></value>
	Public ReadOnly Property CMSHeadingColumn() As BaseClasses.Data.StringColumn
		Get
            Return DirectCast((CType(Me.TableDefinition.ColumnList(2), BaseClasses.Data.StringColumn)), BaseClasses.Data.StringColumn)
		end get
	End Property
	
	''' <summary>
	'''  The column that represents the 'CMS Heading' field.
	''' </summary>
	''' <value>The class representing the SQL <b>VarChar</b></value>
	Public Shared ReadOnly Property  CMSHeading() As BaseClasses.Data.StringColumn
		Get
			Return ProjectsTable.Instance.CMSHeadingColumn
		End Get
	End Property
	
	''' <summary>
	'''  The column that represents the 'Project URL' field.
	''' </summary>
	''' <value>The class representing the SQL <b>VarChar</b></value>
	Public ReadOnly Property ProjectURLColumn() As BaseClasses.Data.UrlColumn
		Get
            Return DirectCast((CType(Me.TableDefinition.ColumnList(3), BaseClasses.Data.UrlColumn)), BaseClasses.Data.UrlColumn)
		end get
	End Property
	
	''' <summary>
	'''  The column that represents the 'Project URL' field.
	''' </summary>
	''' <value>The class representing the SQL <b>VarChar</b></value>
	Public Shared ReadOnly Property  ProjectURL() As BaseClasses.Data.UrlColumn
		Get
			Return ProjectsTable.Instance.ProjectURLColumn
		End Get
	End Property
	
    '''<summary>
    ''' This is a convenience method that provides direct access to the value of the associated field.  It
    ''' gets a collection of ProjectsRecord
    '''</summary>
    '''<param name= "where"> Optional. This specifies the filter to be used in the query.  Takes the form of an SQL WHERE clause, without the 'WHERE' keyword.</param>
	Public Shared Function   GetRecords(where As String) As ProjectsRecord()
		Dim orderBy As BaseClasses.Data.OrderBy = Nothing
		
		' With no ordering, this fetches the first page at the largest batch size, that is, as
		' many matching rows as one call allows.
		Return GetRecords(where, orderBy, BaseClasses.Data.BaseTable.MIN_PAGE_NUMBER, BaseClasses.Data.BaseTable.MAX_BATCH_SIZE)
	End Function
	
	'''<summary>
	''' This is a convenience method that provides direct access to the value of the associated field.  It
	''' gets a collection of ProjectsRecord
	'''</summary>
	'''<param name= "orderBy">Optional. This specifies the sort or sort order to be used in the query.  Corresponds to an SQL ORDER BY clause.</param>
	'''<param name= "where"> Optional. This specifies the filter to be used in the query.  Takes the form of an SQL WHERE clause, without the 'WHERE' keyword.</param>
	Public Shared Function GetRecords(where As String, orderBy As BaseClasses.Data.OrderBy) As ProjectsRecord()

		Return GetRecords(where, orderBy, BaseClasses.Data.BaseTable.MIN_PAGE_NUMBER, BaseClasses.Data.BaseTable.MAX_BATCH_SIZE)
	End Function
	
	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field.  
	''' It gets a collection of ProjectsRecord
	''' </summary>
	'''<param name= "orderBy">Optional. This specifies the sort or sort order to be used in the query.  Corresponds to an SQL ORDER BY clause.</param>
	'''<param name= "where"> Optional. This specifies the filter to be used in the query.  Takes the form of an SQL WHERE clause, without the 'WHERE' keyword.</param>
	''' <param name="pageSize">Specifies the page size for the query, used in conjunction with the <i>pageIndex</i> parameter.
	''' This effectively specifies that only <i>pageSize</i> records be returned, starting from 
	''' page <i>pageIndex</i> (page numbers start at 1).  
	''' </param>
	''' <param name="pageIndex">Specifies the page for the query, used in conjunction with the <i>pageSize</i> parameter.
	''' This effectively specifies that only <i>pageSize</i> records be returned, starting from 
	''' page <i>pageIndex</i> (page numbers start at 1).  
	''' </param>
	Public Shared Function  GetRecords(where As String, orderBy As BaseClasses.Data.OrderBy, pageIndex As Integer, pageSize As Integer) As ProjectsRecord()
	
		Dim sqlFilter As BaseClasses.Data.SqlFilter = Nothing
	
		' A Nothing, empty or whitespace-only where leaves sqlFilter as Nothing, so the query is
		' unfiltered and returns all rows, subject to paging.
		If where IsNot Nothing AndAlso where.Trim() <> "" Then
            sqlFilter = New BaseClasses.Data.SqlFilter(where) 
		End If
		
		Dim recList As ArrayList = ProjectsTable.Instance.GetRecordList(sqlFilter, orderBy, pageIndex, pageSize)
		' An empty result gives an empty array, not Nothing.
		Return CType(recList.ToArray(GetType(ProjectsRecord)), ProjectsRecord())
	End Function

	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field.  It
	''' gets a collection of ProjectsRecord
	''' </summary>
	'''          <param name= "orderBy">This specifies the sort or sort order to be used in the query.  Corresponds to an SQL ORDER BY clause.</param>
	'''          <param name= "where">This specifies the filter to be used in the query.  Takes the form of an SQL WHERE clause, without the 'WHERE' keyword.</param>
	''' <param name="pageSize">Specifies the page size for the query, used in conjunction with the <i>pageIndex</i> parameter.
	''' This effectively specifies that only <i>pageSize</i> records be returned, starting from 
	''' page <i>pageIndex</i> (page numbers start at 1).  
	''' </param>
	''' <param name="pageIndex">Specifies the page for the query, used in conjunction with the <i>pageSize</i> parameter.
	''' This effectively specifies that only <i>pageSize</i> records be returned, starting from 
	''' page <i>pageIndex</i> (page numbers start at 1).  
	''' </param>
	Public Shared Function GetRecords(where As BaseClasses.Data.WhereClause, orderBy As BaseClasses.Data.OrderBy, pageIndex As Integer, pageSize As Integer) As ProjectsRecord()
	
		' where must not be Nothing here, because GetFilter is called on it directly. There is no
		' unfiltered path as in the string overload.
		Dim recList As ArrayList = ProjectsTable.Instance.GetRecordList(where.GetFilter(), orderBy, pageIndex, pageSize)
		Return CType(recList.ToArray(GetType(ProjectsRecord)), ProjectsRecord())
	End Function
	
	'''<summary>
	''' This is a convenience method that provides direct access to the value of the associated field.  
	''' It gets the number of records that the query would return.
	'''</summary>
	'''<param name= "where"> This specifies the filter to be used in the query.  Takes the form of an SQL WHERE clause, without the 'WHERE' keyword.</param>
	Public Shared Function GetRecordCount(where As String) As Integer
		'Get a filter that can be passed to the GetRecordListCount() method.
		Dim sqlFilter As BaseClasses.Data.SqlFilter = Nothing

		' As with GetRecords, an empty where counts every row in the table.
		If where IsNot Nothing AndAlso where.Trim() <> "" Then
            sqlFilter = New BaseClasses.Data.SqlFilter(where) 
		End If
		
		'Get the count
		Return CInt(ProjectsTable.Instance.GetRecordListCount(sqlFilter, nothing))
	End Function
	
	'''<summary>
	''' This is a convenience method that provides direct access to the value of the associated field.  It
	''' gets the number of records that the query would return.
	'''</summary>
	'''<param name= "where">This specifies the filter to be used in the query.  Takes the form of an SQL WHERE clause, without the 'WHERE' keyword.</param>
	Public Shared Function GetRecordCount(where As BaseClasses.Data.WhereClause) As Integer
		'Get the count
        Return CInt(ProjectsTable.Instance.GetRecordListCount(where.GetFilter(), Nothing))
	End Function
	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field.
	''' </summary>
	'''          <param name= "where">Optional. This specifies the filter to be used in the query.  Takes the form of an SQL WHERE clause, without the 'WHERE' keyword.</param>
	''' <returns>Returns the first ProjectsRecord found that matches the filter.</returns>
	Public Shared Function GetRecord(where As String) As ProjectsRecord
		
		Dim orderBy As BaseClasses.Data.OrderBy = Nothing 
		Return GetRecord(where, orderBy)
	End Function
	''' <summary>
	''' This is a convenience method that provides direct access to the value of the associated field.
	''' </summary>
	'''          <param name= "orderBy">Optional. This specifies the sort or sort order to be used in the query.  Corresponds to an SQL ORDER BY clause.</param>
	'''          <param name= "where">Optional. This specifies the filter to be used in the query.  Takes the form of an SQL WHERE clause, without the 'WHERE' keyword.</param>
	''' <returns> Returns the first ProjectsRecord found that matches the filter.</returns>
	Public Shared Function GetRecord(where As String, orderBy As BaseClasses.Data.OrderBy) As ProjectsRecord
	
		Dim sqlFilter As BaseClasses.Data.SqlFilter = Nothing
	
		If where IsNot Nothing AndAlso where.Trim() <> "" Then
            sqlFilter = New BaseClasses.Data.SqlFilter(where) 
		End If
		
		' Only the first page at the smallest batch size is requested, because just one record is
		' needed.
		Dim recList As ArrayList = ProjectsTable.Instance.GetRecordList(sqlFilter, orderBy, BaseClasses.Data.BaseTable.MIN_PAGE_NUMBER, BaseClasses.Data.BaseTable.MIN_BATCH_SIZE)
		Dim rec As ProjectsRecord = Nothing
		' When nothing matches, the result is Nothing rather than an exception.
		If recList.Count > 0 Then
            rec = CType(recList(0), ProjectsRecord)
		End If
		Return rec
	End Function
	''' <summary>
	''' This is one of the two central data retrieval methods, along with <see cref="GetRecords(String, BaseClasses.Data.OrderBy, Integer, Integer)"></see>.
	''' It returns the values of a given column for all of the records specified by the arguments.
	''' </summary>
	''' <param name="col">Specifies the column for which values will be returned.</param>
	''' <param name="orderBy">Optional. This specifies the sort or sort order to be used in the query.  Corresponds to an SQL ORDER BY clause.</param>
	''' <param name="where">Optional. This specifies the filter to be used in the query.  Takes the form of an SQL WHERE clause, without the 'WHERE' keyword.</param>
	''' <param name="maxItems">Specifies that at most <i>maxItems</i> values will be returned.  If set to -1, all possible rows will be 
	''' returned.</param>
	Public Shared Function GetValues(col As BaseClasses.Data.BaseColumn, where As BaseClasses.Data.WhereClause, orderBy As BaseClasses.Data.OrderBy, maxItems As Integer) As String()
		' This method is for returning the values of a single column.

		Dim selection As New BaseClasses.Data.SqlBuilderColumnSelection(false, true)
		selection.AddColumn(col)
		
		' maxItems is passed as the page size for the first page, so it caps the number of values
		' returned.
		Return ProjectsTable.Instance.GetColumnValues(selection, where.GetFilter(), orderBy, BaseClasses.Data.BaseTable.MIN_PAGE_NUMBER, maxItems)
End Function
	'''<summary>
	''' This returns the Data in an ADO.NET DataTable.
	'''</summary>
	'''<param name= "where"> Optional. This specifies the filter to be used in the query.  Takes the form of an SQL WHERE clause, without the 'WHERE' keyword.</param>
	Public Shared Function GetDataTable(where As String) As System.Data.DataTable
		' The full records are loaded before conversion, so the whole result set is held in
		' memory.
		Dim recList() As ProjectsRecord = GetRecords(where)
		Return ProjectsTable.Instance.CreateDataTable(recList, Nothing)
	End Function
	
	'''<summary>
	''' This returns the Data in an ADO.NET DataTable.
	'''</summary>
	'''<param name= "orderBy">Optional. This specifies the sort or sort order to be used in the query.  Corresponds to an SQL ORDER BY clause.</param>
	'''<param name= "where"> Optional. This specifies the filter to be used in the query.  Takes the form of an SQL WHERE clause, without the 'WHERE' keyword.</param>
	Public Shared Function GetDataTable(where As String, orderBy As BaseClasses.Data.OrderBy) As System.Data.DataTable
		Dim recList() As ProjectsRecord = GetRecords(where, orderBy)
		Return ProjectsTable.Instance.CreateDataTable(recList, Nothing)
	End Function
	''' <summary>
	''' This returns the Data in an ADO.NET DataTable.
	''' </summary>
	''' <param name="orderBy">Optional. This specifies the sort or sort order to be used in the query.  Corresponds to an SQL ORDER BY clause.</param>
	'''          <param name= "where">Optional. This specifies the filter to be used in the query.  Takes the form of an SQL WHERE clause, without the 'WHERE' keyword.</param>
	''' <param name="pageSize">Specifies the page size for the query, used in conjunction with the <i>pageIndex</i> parameter.
	''' This effectively specifies that only <i>pageSize</i> records be returned, starting from 
	''' page <i>pageIndex</i> (page numbers start at 1).  
	''' </param>
	''' <param name="pageIndex">Specifies the page for the query, used in conjunction with the <i>pageSize</i> parameter.
	''' This effectively specifies that only <i>pageSize</i> records be returned, starting from 
	''' page <i>pageIndex</i> (page numbers start at 1).  
	''' </param>
	Public Shared Function GetDataTable(where As String, orderBy As BaseClasses.Data.OrderBy, pageIndex As Integer, pageSize As Integer) As System.Data.DataTable
		Dim recList() As ProjectsRecord = GetRecords(where, orderBy, pageIndex, pageSize)
		Return ProjectsTable.Instance.CreateDataTable(recList, Nothing)
	End Function
	''' <summary>
	''' This will delete all of the records that are returned by the filter.  
	''' </summary>
	'''<param name= "where">The filter used to specify which records to delete.  Takes the form of an SQL WHERE clause, without the 'WHERE' keyword.</param>
	Public Shared Sub DeleteRecords(where As String)
		' This is the one place where an empty filter means "do nothing". A Nothing, empty or
		' all-whitespace where returns without deleting anything, so it never reaches
		' DeleteRecordList with no filter. Every other string overload treats an empty filter as
		' "all rows".
		If where = Nothing OrElse where.Trim() ="" Then
			Return
		End If
		Dim sqlFilter As BaseClasses.Data.SqlFilter = New BaseClasses.Data.SqlFilter(where)
		ProjectsTable.Instance.DeleteRecordList(sqlFilter)
	End Sub
	
	'''<summary>
	''' This will export all records that are returned by the filter, subject to Export Security Rules.
	'''</summary>
	'''<param name= "where">The filter used to specify which records to return.  Takes the form of an SQL WHERE clause, without the 'WHERE' keyword.</param>
	Public Shared Function Export(where As String) As String
		Dim sqlFilter As BaseClasses.Data.SqlFilter = nothing

		' An empty where exports every row.
		If where IsNot Nothing AndAlso where.Trim() <> "" Then
            sqlFilter = New BaseClasses.Data.SqlFilter(where) 
		End If
		Return ProjectsTable.Instance.ExportRecordData(sqlFilter)
	End Function
	
	'''<summary>
	''' This will export all records that are returned by the filter.  
	'''</summary>
	'''<param name= "where">The filter used to specify which records to return.</param>
	Public Shared Function Export(where As BaseClasses.Data.WhereClause) As String
		
		Dim filter As BaseClasses.Data.BaseFilter = nothing
        ' Unlike the other WhereClause overloads, this one accepts Nothing and then exports
        ' without a filter.
        If where IsNot Nothing Then
            filter = where.GetFilter()
        End If
        Return ProjectsTable.Instance.ExportRecordData(filter)
	End Function
	
	''' <summary>
	''' Sums the column over the rows selected by where and the page, and returns the result as a
	''' String.
	''' </summary>
	Public Shared Function GetSum(col As BaseClasses.Data.BaseColumn, where As BaseClasses.Data.WhereClause, orderBy As BaseClasses.Data.OrderBy, pageIndex As Integer, pageSize As Integer) As String
		' Calculates the SUM of the specified column over the specified conditions.


		Dim selection As New BaseClasses.Data.SqlBuilderColumnSelection(False, False)
		selection.AddColumn(col, BaseClasses.Data.SqlBuilderColumnOperation.OperationType.Sum)
		
		Return ProjectsTable.Instance.GetColumnStatistics(selection, where.GetFilter(), orderBy, pageIndex, pageSize)
End Function
	
	''' <summary>
	''' Counts the column over the rows selected by where and the page, and returns the result as a
	''' String.
	''' </summary>
	Public Shared Function GetCount(col As BaseClasses.Data.BaseColumn, where As BaseClasses.Data.WhereClause, orderBy As BaseClasses.Data.OrderBy, pageIndex As Integer, pageSize As Integer) As String
		' Calculates the COUNT of the specified column over the specified conditions.


		Dim selection As New BaseClasses.Data.SqlBuilderColumnSelection(False, False)
		selection.AddColumn(col, BaseClasses.Data.SqlBuilderColumnOperation.OperationType.Count)
		
		Return ProjectsTable.Instance.GetColumnStatistics(selection, where.GetFilter(), orderBy, pageIndex, pageSize)
End Function
    Public Shared Function GetColumns() As BaseClasses.Data.BaseColumn()
        Return ProjectsTable.Instance.TableDefinition.Columns
    End Function
    ''' <summary>
    ''' This is part of the BaseTable Interface, it allows us to access the columns in this table without referring to the specific type of the 
    ''' RecordClass.  In this DataProvider, it has the additional benefit that it does not populate any records.  It simply gets a collection 
    ''' of column names for all the columns that are present in this table.  
    ''' </summary>
    ''' <returns>Returns a BaseClasses.Data.ColumnList containing the meta-data information for the columns in the Table.</returns>
    Public Shared Function GetColumnList() As BaseClasses.Data.ColumnList
        Return ProjectsTable.Instance.TableDefinition.ColumnList
    End Function

	Public Shared Function CreateNewRecord() As BaseClasses.IRecord
	
		Return ProjectsTable.Instance.CreateRecord()
	End Function
	
    Public Shared Function CreateNewRecord(tempId As String) As BaseClasses.IRecord

        Return ProjectsTable.Instance.CreateRecord(tempId)
    End Function

	''' <summary>
	''' A column name that GetColumn cannot resolve is treated as read-only, so unknown names never
	''' count as editable.
	''' </summary>
	Public Shared Function isReadOnlyColumn(columnName As String) As Boolean
		Dim col As BaseClasses.Data.BaseColumn = GetColumn(columnName)
		
		If Not IsNothing(col) Then
			Return col.IsValuesReadOnly
		Else
			Return True
		end if
	End Function
	
	Public Shared Function GetColumn(uniqueColumnName As String) As BaseClasses.Data.BaseColumn
		Dim retColumn As BaseClasses.Data.BaseColumn
		
		' The lookup uses the column's unique name.
		retColumn = ProjectsTable.Instance.TableDefinition.ColumnList.GetByUniqueName(uniqueColumnName)
		
		Return retColumn
	End Function
		
	''' <summary>
	''' This will return a ProjectsRecord for the row identified by 'id'.
	''' </summary>
	''' <param name="id">The key that references the requested row.</param>
	Public Shared Function GetRecord(id As String, bMutable As Boolean) As ProjectsRecord
		
		' bMutable is passed straight to GetRecordData.
		Return CType(ProjectsTable.Instance.GetRecordData(id, bMutable), ProjectsRecord)
	End Function
	''' <summary>
	''' This will return a ProjectsRecord for the row identified by 'id'.
	''' </summary>
	''' <param name="id">The key that references the requested row.</param>
	'''
	Public Shared Function GetRecord(id As BaseClasses.Data.KeyValue, bMutable As Boolean) As ProjectsRecord
		
		Return CType(ProjectsTable.Instance.GetRecordData(id, bMutable), ProjectsRecord)
	End Function
	''' <summary>
	''' This method provides a strongly-typed alternative to the base method.
	''' </summary>
	Public Function NewRecord( ProjectNameValue as String,  CMSHeadingValue as String,  ProjectURLValue as String) As BaseClasses.Data.KeyValue
		' This is an instance method, unlike the shared helpers. ProjectID is not set here; the
		' key is read back from the record after Create.
		Dim rec As  BaseClasses.IPrimaryKeyRecord = CType(Me.CreateRecord(), BaseClasses.IPrimaryKeyRecord)

		
		' All three values must be set before rec.Create() saves the record.
		rec.SetString(ProjectNameValue, Me.ProjectNameColumn)
		rec.SetString(CMSHeadingValue, Me.CMSHeadingColumn)
		rec.SetString(ProjectURLValue, Me.ProjectURLColumn)
	
		' Save the record.
		rec.Create()
		
		'Return the Key.
		Dim ProjectIDValue As  BaseClasses.Data.KeyValue = rec.GetID()
		' This is the key of the record just created, which callers can use with GetRecord or
		' DeleteRecord.
		Return ProjectIDValue
    End Function
	' Delete methods
	''' <summary>
	''' This will remove the row identified by 'kv' from the table.
	''' </summary>
	''' <param name="kv">The key of the row to delete.</param>
	''' 
	Public Overloads Shared Sub DeleteRecord(kv As BaseClasses.Data.KeyValue)
	    ProjectsTable.Instance.DeleteOneRecord(kv)
	End Sub
	
	' Methods to check for the existence of records.
	''' <summary>
	''' Checks for the existence of a record with the passed-in Primary Key value.
	''' </summary>
	''' <param name="kv">The key of the row to look for.</param>
    ''' 
	Public Overloads Shared Function DoesRecordExist(kv As BaseClasses.Data.KeyValue) As Boolean
		' A database error raised by GetRecord is passed on; any other exception counts as "not
		' found" and yields False.
		Dim bRecordExists As Boolean = True
		
		Try
			GetRecord(kv, false)
		Catch e As System.Data.Common.DbException
			Throw
		Catch e As Exception
			bRecordExists = false
		End Try
		
		Return bRecordExists
	End Function
	
	''' <summary>
	''' This provides access to the names of the columns that represent the Primary Key.  The columns are returned in the order they are defined.  
	''' </summary>
	''' <returns>An ColumnList containing the Primary Key columns.</returns>
    ''' 
	Public Shared Function GetPrimaryKeyColumns() As BaseClasses.Data.ColumnList
		' Returns Nothing when the table definition has no primary key.
		If Not IsNothing(ProjectsTable.Instance.TableDefinition.PrimaryKey)  Then 
            Return (CType(ProjectsTable.Instance.TableDefinition.PrimaryKey, BaseClasses.Data.BaseKey)).Columns 
		Else
			return Nothing
		end if
	End Function			
	
    ''' <summary>
    ''' This creates a KeyValue for this table, based on the passed-in string.  This avoids callers having to be aware of the Primary 
    ''' Key of the table, which columns compose it, etc.  It returns nothing if the input parameter is not valid in some way.
    ''' </summary>
    ''' <returns>A KeyValue for this table, based on the passed-in string.  It returns nothing if the input parameter is not valid in some way.</returns>
    ''' 
    Public Shared Function GetKeyValue(ByVal key As Object) As BaseClasses.Data.KeyValue
        Dim kv As BaseClasses.Data.KeyValue = Nothing

        ' The result stays Nothing when the table has no primary key, and callers must allow for
        ' that.
        If (Not IsNothing(ProjectsTable.Instance.TableDefinition.PrimaryKey))  Then 
            Dim bCompositeKey As Boolean = False
            bCompositeKey = (CType(ProjectsTable.Instance.TableDefinition.PrimaryKey, BaseClasses.Data.BaseKey)).IsCompositeKey

            ' Only a composite key given as an array takes the element-by-element path. Any other
            ' input goes through CStr and PrimaryKey.ParseValue below.
            If (bCompositeKey AndAlso key.GetType().IsArray) Then
                kv = New BaseClasses.Data.KeyValue()

                Dim bFirst As String = ""
                Dim arr As Array = CType(key, Array)

                If (Not IsNothing(arr)) Then
                    Dim elementCount As Integer = arr.Length
                    Dim keyColumns As BaseClasses.Data.ColumnList = (CType(ProjectsTable.Instance.TableDefinition.PrimaryKey, BaseClasses.Data.BaseKey)).Columns

                    Dim ix As Integer = 0
                    ' Array elements are matched to key columns by position. For key columns (A,
                    ' B), the array {"5", "7"} gives A=5 and B=7. Extra elements are ignored. A
                    ' shorter array makes arr.GetValue throw IndexOutOfRangeException.
                    For Each col As BaseClasses.Data.BaseColumn in keyColumns
                        ' Each element is converted with CStr before being added to the key.
                        Dim val As String = CStr(arr.GetValue(ix))

                        ' Views are keyed by each column's UniqueName and tables by its
                        ' InternalName, so the same array builds different KeyValue element names
                        ' depending on the table type.
                        If (ProjectsTable.Instance.TableDefinition.TableType = BaseClasses.Data.TableDefinition.TableTypes.View) Then
                            kv.AddElement(col.UniqueName, val)
                        Else
                            kv.AddElement(col.InternalName, val)
                        End If


                        ix = ix + 1
                    Next
                End If
            Else
		   	    ' For a single-column key, the whole input is converted to a string and parsed by
		   	    ' the primary key definition.
		   	    kv = ProjectsTable.Instance.TableDefinition.PrimaryKey.ParseValue(CStr(key)) 
		    End If			
        End If

        Return kv
    End Function

End Class
End Namespace
