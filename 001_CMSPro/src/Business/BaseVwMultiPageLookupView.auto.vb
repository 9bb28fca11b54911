Imports BaseClasses.Data

Namespace Business
''' <summary>
''' The generated superclass for the <see cref="VwMultiPageLookupView"></see> class.
''' </summary>
''' <remarks>
''' This class is not intended to be instantiated directly.  To obtain an instance of this class, use the methods of the <see cref="VwMultiPageLookupView"></see> class.
''' </remarks>
''' <seealso cref="VwMultiPageLookupView"></seealso>

<Serializable()> _
Public Class BaseVwMultiPageLookupView
	Inherits BaseClasses.Data.KeylessTable

#Region "Class Definition"

    ''' <summary>
    ''' Holds the XML table definition; Initialize parses it on every call.
    ''' </summary>
    Private ReadOnly TableDefinitionString As String


    Protected Sub New() 
		MyBase.New()
		' initialize table definition from xml node
		TableDefinitionString = VwMultiPageLookupDefinition.GetXMLString()
		' Must run after TableDefinitionString is assigned, because Initialize reads it.
		' Initialize is Overridable and is called from this constructor, so an override runs
		' before the derived constructor body and must not rely on fields that body sets.
		Me.Initialize()
	End Sub
	
	
    ' Initialize
    Protected Overridable Sub Initialize()
 		' The XML definition supplies the column list and the connection name used below.
 		Dim tableDef As XmlTableDefinition = New XmlTableDefinition(TableDefinitionString)
		' A fresh definition replaces any earlier one; the columns are filled in from the XML
		' definition before anything reads ColumnList.
		Me.TableDefinition = New TableDefinition()
		' Initialize table group and name
		Me.TableDefinition.TableClassName = System.Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.VwMultiPageLookupView")
        
        ' Initialize columns from XML definition
        tableDef.InitializeTableDefinition(Me.TableDefinition)
		
		
		' Initialize connection and app names
		Me.ConnectionName = tableDef.GetConnectionName()
		' CreateQualifiedName joins type and assembly with a comma, giving
		' "CMSPro.Business.VwMultiPageLookupRecord, App_Code".
		Me.RecordClassName = System.Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.VwMultiPageLookupRecord")
		Me.ApplicationName = "App_Code"
		
		
		
 		' Must come after ConnectionName and ApplicationName are set, since the adapter copies
 		' both from the table.
 		Me.DataAdapter = New CMSPro.Data.VwMultiPageLookupSqlView()
		CType(Me.DataAdapter, CMSPro.Data.VwMultiPageLookupSqlView).ConnectionName = Me.ConnectionName
		CType(Me.DataAdapter, CMSPro.Data.VwMultiPageLookupSqlView).ApplicationName = Me.ApplicationName
		
		
        ' Depends on the adapter created above, so it has to stay last in Initialize.
        Me.TableDefinition.AdapterMetaData = Me.DataAdapter.AdapterMetaData

	End Sub

#End Region

#Region "Columns Collection"



#Region "Column Accessors"


    ''' <summary>
    ''' This is a convenience method that provides direct access to the value of the associated column.
    ''' </summary>
    Public ReadOnly Property BodyColumn() As BaseClasses.Data.ClobColumn
        Get
            ' Columns are read by position in the XML definition: 0 Body, 1 DateStamp, 2
            ' ContentUnitDefinitionID, 3 ContentUnitID, 4 StoryOrder. Reordering the definition
            ' makes these casts throw InvalidCastException or return the wrong column.
            Return CType(Me.TableDefinition.ColumnList(0), BaseClasses.Data.ClobColumn)
        End Get
    End Property

    ''' <summary>
    ''' This is a convenience property that provides direct access to the value of the associated column.
    ''' </summary>
    ''' <value>The default value is System.DBNull.Value</value>
    Public Shared ReadOnly Property Body() As BaseClasses.Data.ClobColumn
        Get
            ' The shared properties all go through VwMultiPageLookupView.Instance, so every caller
            ' reads the same column objects.
            Return VwMultiPageLookupView.Instance.BodyColumn
        End Get

    End Property


    ''' <summary>
    ''' This is a convenience method that provides direct access to the value of the associated column.
    ''' </summary>
    Public ReadOnly Property DateStampColumn() As BaseClasses.Data.DateColumn
        Get
            Return CType(Me.TableDefinition.ColumnList(1), BaseClasses.Data.DateColumn)
        End Get
    End Property

    ''' <summary>
    ''' This is a convenience property that provides direct access to the value of the associated column.
    ''' </summary>
    ''' <value>The default value is System.DBNull.Value</value>
    Public Shared ReadOnly Property DateStamp() As BaseClasses.Data.DateColumn
        Get
            Return VwMultiPageLookupView.Instance.DateStampColumn
        End Get

    End Property


    ''' <summary>
    ''' This is a convenience method that provides direct access to the value of the associated column.
    ''' </summary>
    Public ReadOnly Property ContentUnitDefinitionIDColumn() As BaseClasses.Data.NumberColumn
        Get
            Return CType(Me.TableDefinition.ColumnList(2), BaseClasses.Data.NumberColumn)
        End Get
    End Property

    ''' <summary>
    ''' This is a convenience property that provides direct access to the value of the associated column.
    ''' </summary>
    ''' <value>The default value is System.DBNull.Value</value>
    Public Shared ReadOnly Property ContentUnitDefinitionID() As BaseClasses.Data.NumberColumn
        Get
            Return VwMultiPageLookupView.Instance.ContentUnitDefinitionIDColumn
        End Get

    End Property


    ''' <summary>
    ''' This is a convenience method that provides direct access to the value of the associated column.
    ''' </summary>
    Public ReadOnly Property ContentUnitIDColumn() As BaseClasses.Data.NumberColumn
        Get
            Return CType(Me.TableDefinition.ColumnList(3), BaseClasses.Data.NumberColumn)
        End Get
    End Property

    ''' <summary>
    ''' This is a convenience property that provides direct access to the value of the associated column.
    ''' </summary>
    ''' <value>The default value is System.DBNull.Value</value>
    Public Shared ReadOnly Property ContentUnitID() As BaseClasses.Data.NumberColumn
        Get
            Return VwMultiPageLookupView.Instance.ContentUnitIDColumn
        End Get

    End Property


    ''' <summary>
    ''' This is a convenience method that provides direct access to the value of the associated column.
    ''' </summary>
    Public ReadOnly Property StoryOrderColumn() As BaseClasses.Data.NumberColumn
        Get
            Return CType(Me.TableDefinition.ColumnList(4), BaseClasses.Data.NumberColumn)
        End Get
    End Property

    ''' <summary>
    ''' This is a convenience property that provides direct access to the value of the associated column.
    ''' </summary>
    ''' <value>The default value is System.DBNull.Value</value>
    Public Shared ReadOnly Property StoryOrder() As BaseClasses.Data.NumberColumn
        Get
            Return VwMultiPageLookupView.Instance.StoryOrderColumn
        End Get

    End Property


#End Region

#End Region

#Region "Where Clause"

    ''' <summary>
    ''' This method creates a '"where" clause from a SqlFilter and passes to <see cref="GetRecords(string, BaseClasses.Data.OrderBy, int, int)"></see>.
    ''' </summary>
    ''' <param name="where">The filter controls the rows that are chosen from the datastore.  The datastore
    ''' selects all the rows that match the filter.  A filter with a value of null does not restrict
    ''' the returned records in any way and all records are returned.</param>
    Public Overloads Shared Function GetRecords(ByVal where As String) As VwMultiPageLookupRecord()
        ' Returns only the first page, capped at BaseTable.MAX_BATCH_SIZE rows, in no guaranteed
        ' order.
        Return GetRecords(where, Nothing, BaseTable.MIN_PAGE_NUMBER, BaseTable.MAX_BATCH_SIZE)
    End Function


    ''' <summary>
    ''' This method creates a '"where" clause from a SqlFilter and passes to <see cref="GetRecords(string, BaseClasses.Data.OrderBy, int, int)"></see>.
    ''' </summary>
    ''' <param name="where">The filter controls the rows that are chosen from the datastore.  The datastore
    ''' selects all the rows that match the filter.  A filter with a value of null does not restrict
    ''' the returned records in any way and all records are returned.</param>
    ''' <param name="orderBy">The orderBy is used to order the rows of
    ''' the returned records.  A null signifies that the records are delivered in the
    ''' order they are found in the underlying datastore and that may not be deterministic.</param>
    Public Overloads Shared Function GetRecords(ByVal where As String, ByVal orderBy As OrderBy) As VwMultiPageLookupRecord()
        ' Same page and size cap as the where-only overload, but ordered by orderBy.
        Return GetRecords(where, orderBy, BaseTable.MIN_PAGE_NUMBER, BaseTable.MAX_BATCH_SIZE)
    End Function


    ''' <summary>
    ''' This method creates a '"where" clause from a SqlFilter and passes to <see cref="GetRecords(string, BaseClasses.Data.OrderBy, int, int)"></see>.
    ''' </summary>
    ''' <param name="where">The filter controls the rows that are chosen from the datastore.  The datastore
    ''' selects all the rows that match the filter.  A filter with a value of null does not restrict
    ''' the returned records in any way and all records are returned.</param>
    ''' <param name="orderBy">The orderBy is used to order the rows of
    ''' the returned records.  A null signifies that the records are delivered in the
    ''' order they are found in the underlying datastore and that may not be deterministic.</param>
    ''' <param name="pageIndex">The zero based index of the page to be retrieved.</param>
    ''' <param name="pageSize">The maximum number of records to be returned in the page.</param>
    ''' <returns>A corresponding array of BaseClasses.Data.BaseTable.</returns>
    Public Overloads Shared Function GetRecords(ByVal where As String, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As VwMultiPageLookupRecord()
        Dim vwMultiPageLookupFilter As SqlFilter = Nothing
        ' A where that is Nothing, empty or only whitespace leaves the filter as Nothing, so every
        ' row qualifies.
        If (Not where Is Nothing) AndAlso (where.Trim() <> "") Then
            vwMultiPageLookupFilter = New SqlFilter(where)
        End If

        Dim recordList As System.Collections.ArrayList = _
            VwMultiPageLookupView.Instance.GetRecordList(vwMultiPageLookupFilter, orderBy, pageIndex, pageSize)
        ' ToArray throws InvalidCastException if the list holds anything other than
        ' VwMultiPageLookupRecord.
        Return CType(recordList.ToArray(GetType(VwMultiPageLookupRecord)), VwMultiPageLookupRecord())
    End Function


    ''' <summary>
    ''' This method performs the same function as <see cref="GetRecords(string, OrderBy)"></see> 
    ''' but offers the benefits of strong typing.  This method accepts a
    ''' <see cref="WhereClause"></see> which can be used to specify parameters for selecting data from the datastore.
    ''' </summary>
    ''' <returns>An array containing the records.</returns>
    Public Overloads Shared Function GetRecords(ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As VwMultiPageLookupRecord()
        ' where must not be Nothing here; GetFilter is called on it without a check, unlike the
        ' string overload.
        Dim recordList As System.Collections.ArrayList = VwMultiPageLookupView.Instance.GetRecordList(where.GetFilter(), orderBy, pageIndex, pageSize)
        Return CType(recordList.ToArray(GetType(VwMultiPageLookupRecord)), VwMultiPageLookupRecord())
    End Function


    ''' <summary>
    ''' This method returns the count of the records that would be returned using the same filter.
    ''' </summary>
    ''' <param name="where">The filter disqualifies rows from being chosen in the same manner as <see cref="GetRecords(string)"></see>.</param>
    ''' <returns>The number of rows that match the filter.</returns>
    Public Overloads Shared Function GetRecordCount(ByVal where As String) As Integer
        Dim vwMultiPageLookupFilter As SqlFilter = Nothing
        If (Not where Is Nothing) AndAlso (where.Trim() <> "") Then
            vwMultiPageLookupFilter = New SqlFilter(where)
        End If

        ' Ordering plays no part in a count, so Nothing is passed for it.
        Return CType(VwMultiPageLookupView.Instance.GetRecordListCount(vwMultiPageLookupFilter, Nothing), Integer)
    End Function


    ''' <summary>
    ''' This method performs the same function as <see cref="GetRecordCount(string)"></see> 
    ''' but offers the benefits of Strong Typing.  This method accepts a
    ''' <see cref="WhereClause"></see> which can be used to specify parameters for selecting data from the datastore.
    ''' </summary>
    ''' <returns>The number of rows that match the filter.</returns>
    Public Overloads Shared Function GetRecordCount(ByVal where As WhereClause) As Integer
        ' where must not be Nothing; it is dereferenced without a check.
        Return CType(VwMultiPageLookupView.Instance.GetRecordListCount(where.GetFilter(), Nothing), Integer)
    End Function
#End Region

#Region "Strongly Typed Accessors"

    ''' <summary>
    ''' This method acts as a strongly typed version of <see cref="BaseClasses.Data.BaseTable.GetRecord(SqlFilter, OrderBy)"></see>.
    ''' </summary>
    ''' <param name="where">The filter follows the same semantics as in <see cref="GetRecords(string)"></see>.</param>
    ''' <returns>If the record is not found, the result is Nothing.</returns>
    Public Overloads Shared Function GetRecord(ByVal where As String) As VwMultiPageLookupRecord

        ' With no ordering, the row returned when several match is not guaranteed to be the same
        ' each time.
        Return GetRecord(where, Nothing)

    End Function
    ''' <summary>
    ''' This method acts as a strongly typed version of <see cref="BaseClasses.Data.BaseTable.GetRecord(SqlFilter, OrderBy)"></see>.
    ''' </summary>
    ''' <param name="where">The filter follows the same semantics as in <see cref="GetRecords(string)"></see>.</param>
    ''' <param name="orderBy">The orderBy follows the same semantics as in <see cref="GetRecords(string)"></see>.</param>
    ''' <returns>If the record is not found, the result is Nothing.</returns>
    Public Overloads Shared Function GetRecord(ByVal where As String, ByVal orderBy As OrderBy) As VwMultiPageLookupRecord

        Dim vwMultiPageLookupFilter As SqlFilter = Nothing
        If (Not where Is Nothing) AndAlso (where.Trim() <> "") Then
            vwMultiPageLookupFilter = New SqlFilter(where)
        End If


        ' Asks for only the first page of MIN_BATCH_SIZE rows, since just one record is kept.
        Dim recList As ArrayList = VwMultiPageLookupView.Instance.GetRecordList(vwMultiPageLookupFilter, orderBy, BaseTable.MIN_PAGE_NUMBER, BaseTable.MIN_BATCH_SIZE)

        Dim rec As VwMultiPageLookupRecord = Nothing
        ' No matching row gives Nothing rather than an exception.
        If recList.Count > 0 Then
            rec = CType(recList(0), VwMultiPageLookupRecord)
        End If

        Return rec

    End Function

#End Region


#Region "Get Values"

    ''' <summary>
    ''' Retrieves column values from the database and returns as a string array.
    ''' </summary>
    ''' <param name="col">The column to retrieve.</param>
    ''' <param name="where">The filter follows the same semantics as in <see cref="GetRecords(string)"></see>.</param>
    ''' <param name="orderBy">The orderBy follows the same semantics as in <see cref="GetRecords(string)"></see>.</param>
    ''' <returns>A String array containing the values.</returns>
    Public Overloads Shared Function GetValues(ByVal col As BaseColumn, ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal maxItems As Integer) As String()
        Dim selection As New SqlBuilderColumnSelection(False, True)
        selection.AddColumn(col)
        ' maxItems is used as the page size of the first page, so it caps how many values come
        ' back. where must not be Nothing.
        Return VwMultiPageLookupView.Instance.GetColumnValues(selection, where.GetFilter(), orderBy, BaseTable.MIN_PAGE_NUMBER, maxItems)
    End Function

#End Region

#Region "Convert to DataTable"

    ''' <summary>
    ''' Creates an ADO.NET DataTable from records in the database using <see cref="GetRecords(string)"></see>.
    ''' </summary>
    ''' <param name="where">The filter follows the same semantics as in <see cref="GetRecords(string)"></see>.</param>
    Public Overloads Shared Function GetDataTable(ByVal where As String) As DataTable

        Dim recs() As VwMultiPageLookupRecord = GetRecords(where)
        ' Passes through GetRecords(where), so the table holds at most MAX_BATCH_SIZE rows.
        Return VwMultiPageLookupView.Instance.CreateDataTable(recs, Nothing)
 
    End Function


    ''' <summary>
    ''' Creates an ADO.NET DataTable from records in the database using <see cref="GetRecords(string, OrderBy)"></see>.
    ''' </summary>
    ''' <param name="where">The filter follows the same semantics as in <see cref="GetRecords(string, OrderBy)"></see>.</param>
    ''' <param name="orderBy">The orderBy follows the same semantics as in <see cref="GetRecords(string, OrderBy)"></see>.</param>
    Public Overloads Shared Function GetDataTable(ByVal where As String, ByVal orderBy As OrderBy) As DataTable

        Dim recs() As VwMultiPageLookupRecord = GetRecords(where, orderBy)
        Return VwMultiPageLookupView.Instance.CreateDataTable(recs, Nothing)
 
    End Function


    ''' <summary>
    ''' Creates an ADO.NET DataTable from records in the database using <see cref="GetRecords(string, OrderBy, integer, integer)"></see>.
    ''' </summary>
    ''' <param name="where">The filter follows the same semantics as in <see cref="GetRecords(string, OrderBy, integer, integer)"></see>.</param>
    ''' <param name="orderBy">The orderBy follows the same semantics as in <see cref="GetRecords(string, OrderBy, integer, integer)"></see>.</param>
    Public Overloads Shared Function GetDataTable(ByVal where As String, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As DataTable

        Dim recs() As VwMultiPageLookupRecord = GetRecords(where, orderBy, pageIndex, pageSize)
        Return VwMultiPageLookupView.Instance.CreateDataTable(recs, Nothing)
 
    End Function

#End Region

#Region "Delete Methods"

    ''' <summary>
    ''' This method deletes records that match the provided "where" clause.
    ''' </summary>
    ''' <param name="where">The filter controls the rows that are chosen from the datastore.  The datastore deletes
    ''' all the rows that match the filter.</param>
    Public Overloads Shared Sub DeleteRecords(ByVal where As String)
        ' A blank where deletes nothing and returns quietly, so an empty filter can never remove
        ' every row. This is the opposite of GetRecords, where a blank where matches every row.
        ' Comparing a String to Nothing in VB is true for both Nothing and "".
        If where = Nothing OrElse where.Trim() = "" Then
            Return
        End If

        Dim purchaseFilter As New SqlFilter(where)
        VwMultiPageLookupView.Instance.DeleteRecordList(purchaseFilter)
    End Sub

#End Region

#Region "Export"
    ''' <summary>
    ''' This method exports an XML string containing all the records
    ''' matching the specified search criteria.  
    ''' </summary>
    ''' <param name="where">The filter controls the rows that are chosen from the datastore.  The datastore selects
    ''' all the rows that match the filter.  A filter with a value of null does not restrict
    ''' the returned records in any way and all records are returned.  If without a filter the entire
    ''' contents of the database will be returned, then where should be set to Nothing instead
    ''' of passing in an empty filter.  Examples of this parameter follow the same semantics
    ''' as in <see cref="GetRecords(string)"></see></param>
    Public Overloads Shared Function Export(ByVal where As String) As String
        Dim whereSqlFilter As SqlFilter = Nothing
        If Not where Is Nothing AndAlso where.Trim() <> "" Then
            whereSqlFilter = New SqlFilter(where)
        End If
        ' A blank where exports every row.
        Return VwMultiPageLookupView.Instance.ExportRecordData(whereSqlFilter)
    End Function


    ''' <summary>
    ''' This method performs the same function as <see cref="Export(string)"></see>
    ''' but offers the benefits of Strong Typing.
    ''' </summary>
    Public Overloads Shared Function Export(ByVal where As WhereClause) As String
        Dim whereFilter As BaseFilter = Nothing
        ' Unlike GetRecords(WhereClause), Nothing is accepted here and exports every row.
        If where IsNot Nothing Then
            whereFilter = where.GetFilter()
        End If
        Return VwMultiPageLookupView.Instance.ExportRecordData(whereFilter)
    End Function
#End Region

#Region "Get Statistics"

    ''' <summary>
    ''' Returns statistical information from columns of type Decimal or number.
    ''' </summary>
    ''' <param name="col">The column.</param>
    ''' <param name="where">The filter follows the same semantics as in <see cref="GetRecords(string)"></see>.</param>
    ''' <param name="orderBy">The orderBy follows the same semantics as in <see cref="GetRecords(string)"></see>.</param>
    ''' <param name="pageIndex">The zero based index of the page to be retrieved.</param>
    ''' <param name="pageSize">The maximum number of records to be returned in the page.</param>
    Public Overloads Shared Function GetSum(ByVal col As BaseColumn, ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String
        Dim selection As New SqlBuilderColumnSelection(False, False)
        selection.AddColumn(col, SqlBuilderColumnOperation.OperationType.Sum)

        ' The sum is returned as a String; where must not be Nothing.
        Return VwMultiPageLookupView.Instance.GetColumnStatistics(selection, where.GetFilter(), orderBy, pageIndex, pageSize)
    End Function

    ''' <summary>
    ''' Returns statistical information from a column of any type.
    ''' </summary>
    ''' <param name="col">The column.</param>
    ''' <param name="where">The filter follows the same semantics as in <see cref="GetRecords(string)"></see>.</param>
    ''' <param name="orderBy">The orderBy follows the same semantics as in <see cref="GetRecords(string)"></see>.</param>
    ''' <param name="pageIndex">The zero based index of the page to be retrieved.</param>
    ''' <param name="pageSize">The maximum number of records to be returned in the page.</param>
    Public Overloads Shared Function GetCount(ByVal col As BaseColumn, ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String
        Dim selection As New SqlBuilderColumnSelection(False, False)
        selection.AddColumn(col, SqlBuilderColumnOperation.OperationType.Count)

        ' The count is returned as a String; where must not be Nothing.
        Return VwMultiPageLookupView.Instance.GetColumnStatistics(selection, where.GetFilter(), orderBy, pageIndex, pageSize)
    End Function
#End Region

#Region "Get Columns"

    ''' <summary>
    ''' Shadows hides the base member, so these column lists are reached only when called through
    ''' this class.
    ''' </summary>
    Public Shared Shadows Function GetColumns() As BaseColumn()
        Return VwMultiPageLookupView.Instance.TableDefinition.Columns
    End Function

    Public Shared Shadows Function GetColumnList() As ColumnList
        Return VwMultiPageLookupView.Instance.TableDefinition.ColumnList
    End Function

#End Region

#Region "Create Record"

	
    ''' <summary>
    ''' Creates a new record and assigns a tempId.
    ''' </summary>
    ''' <returns>The new <see cref="VwMultiPageLookupRecord"></see> object.</returns>
    Public Overloads Shared Function CreateNewRecord() As BaseClasses.IRecord
		' Goes through the shared instance, so the record uses this view's definition and record
		' class.
		Return VwMultiPageLookupView.Instance.CreateRecord()
	End Function

	
    ''' <summary>
    ''' Creates a new record and assigns a tempId. If you know the format for tempId, then you can use 
    ''' this function to create a new record with a name that you specify.  Note: That is tempId is not 
    ''' saved in the database, but can be used to create relationships to other records in the application
    ''' cache which will allow you to save or get related records properly. Using a tempID in an updateable 
    ''' field which will be displayed to the user is inadvised. 
    ''' </summary>
    ''' <returns>The new <see cref="VwMultiPageLookupRecord"></see> object.</returns>
    Public Overloads Shared Function CreateNewRecord(ByVal tempId as String) As BaseClasses.IRecord
		Return VwMultiPageLookupView.Instance.CreateRecord(tempId)
	End Function
#End Region

#Region "Shared Methods"

    ''' <summary>
    ''' Returns whether a column is read-only or not. If the user is logged in with a dataRights
    ''' user account, this user may not have write access to a particular field.
    ''' </summary>
    ''' <param name="columnName">The name of the column.</param>
    ''' <returns></returns>
    Public Shared Shadows Function isReadOnlyColumn(ByVal columnName As String) As Boolean
        ' An unknown column name is reported as read-only, so a misspelled name blocks writes
        ' rather than permitting them.
        Dim col As BaseColumn = GetColumn(columnName)
        If Not IsNothing(col) Then
            Return col.IsValuesReadOnly
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns the <see cref="BaseColumn">BaseColumn</see> object for a given column name.
    ''' </summary>
    ''' <param name="uniqueColumnName">The column name.</param>
    Public Overloads Shared Function GetColumn(ByVal uniqueColumnName As String) As BaseColumn
        ' isReadOnlyColumn relies on this returning Nothing for a name that is not in the list.
        Dim col As BaseColumn = VwMultiPageLookupView.Instance.TableDefinition.ColumnList.GetByUniqueName(uniqueColumnName)
        Return col
    End Function

#End Region


End Class
End Namespace
