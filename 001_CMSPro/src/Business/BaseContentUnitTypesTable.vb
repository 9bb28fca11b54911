Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.Reflection
Imports System.Text.RegularExpressions

Imports BaseClasses
Imports BaseClasses.Data

Namespace Business

''' <summary>
''' The generated superclass for the <see cref="ContentUnitTypesTable"></see> class.
''' </summary>
''' <remarks>
''' This class is not intended to be instantiated directly.  To obtain an instance of this class, 
''' use methods in the <see cref="ContentUnitTypesTable"></see> class (<see cref="ContentUnitTypesTable.Instance"></see>).
''' </remarks>
''' <seealso cref="ContentUnitTypesTable"></seealso>

<Serializable()> _
Public Class BaseContentUnitTypesTable
        Inherits BaseClasses.Data.PrimaryKeyTable

    ''' <summary>
    ''' Field initializers run before the constructor body, so this string is already set when
    ''' Initialize reads it. A subclass that overrides Initialize runs before its own field
    ''' initializers.
    ''' </summary>
    Private ReadOnly TableDefinitionString As String = CMSPro.Business.ContentUnitTypesDefinition.GetXMLString()

    ''' <summary>
    ''' Protected so that instances come from ContentUnitTypesTable.Instance rather than direct
    ''' construction.
    ''' </summary>
    Protected Sub New()
        Me.Initialize()
    End Sub

    Protected Overridable Sub Initialize()
        ' The XML definition populates the empty TableDefinition created on the next line, so that
        ' object must exist before InitializeTableDefinition is called.
        Dim def As New XmlTableDefinition(TableDefinitionString)
        Me.TableDefinition = New TableDefinition
        ' The class is found by this assembly-qualified name string, so renaming or moving
        ' ContentUnitTypesTable means updating the name here.
        Me.TableDefinition.TableClassName = [Assembly].CreateQualifiedName("App_Code", "CMSPro" & "." & "Business" & "." & "ContentUnitTypesTable")
        def.InitializeTableDefinition(Me.TableDefinition)
        ' ConnectionName must be set before the adapter is created, because the adapter copies it
        ' on the following lines.
        Me.ConnectionName = def.GetConnectionName()

        ' Like TableClassName, this is a string lookup that must match the ContentUnitTypesRecord
        ' class.
        Me.RecordClassName = [Assembly].CreateQualifiedName("App_Code", "CMSPro" & "." & "Business" & "." & "ContentUnitTypesRecord")

        Me.ApplicationName = "App_Code"

        Me.DataAdapter = New CMSPro.Data.ContentUnitTypesSqlTable
        DirectCast(Me.DataAdapter, CMSPro.Data.ContentUnitTypesSqlTable).ConnectionName = Me.ConnectionName
        DirectCast(Me.DataAdapter, CMSPro.Data.ContentUnitTypesSqlTable).ApplicationName = Me.ApplicationName
        ' This must run after the adapter exists, since the table definition takes its metadata
        ' from it.
        Me.TableDefinition.AdapterMetaData = Me.DataAdapter.AdapterMetaData
        
    End Sub

    Public ReadOnly Property ContentUnitTypeIDColumn() As BaseClasses.Data.NumberColumn
        Get
            ' Columns are taken by position, so index 0 depends on ContentUnitTypeID being first
            ' in the XML definition.
            Return DirectCast(Me.TableDefinition.ColumnList(0), BaseClasses.Data.NumberColumn)
        End Get
    End Property

    Public Shared ReadOnly Property ContentUnitTypeID() As BaseClasses.Data.NumberColumn
        Get
            ' The shared accessors go through the singleton, so every caller sees the same column
            ' objects.
            Return ContentUnitTypesTable.Instance.ContentUnitTypeIDColumn
        End Get
    End Property

    Public ReadOnly Property ContentUnitTypeColumn() As BaseClasses.Data.StringColumn
        Get
            ' Index 1 must stay ContentUnitType in the column order of the definition.
            Return DirectCast(Me.TableDefinition.ColumnList(1), BaseClasses.Data.StringColumn)
        End Get
    End Property

    Public Shared ReadOnly Property ContentUnitType() As BaseClasses.Data.StringColumn
        Get
            Return ContentUnitTypesTable.Instance.ContentUnitTypeColumn
        End Get
    End Property

    ''' <summary>
    '''  Return a strongly-typed array of ContentUnitTypesRecord records.  
    '''  If there are no records returned, then an empty array is returned.
    ''' </summary>
    ''' <param name="where">A string that forms a where clause into the table to restrict the records returned.
    ''' Formatted according to the rules of a SQL where clause. May be null or an empty string.</param>
    ''' <returns>A strongly-typed array of records of type <see cref="ContentUnitTypesRecord"></see>. Never returns NULL.</returns>
    ''' <seealso cref="GetRecords(String,OrderBy,Int32,Int32)" ></seealso>
    ''' <seealso cref="GetRecordCount(String)" ></seealso>
    Public Shared Function GetRecords(ByVal where As String) As ContentUnitTypesRecord()
        ' With no paging arguments, this returns the first page at MAX_BATCH_SIZE.
        Return GetRecords(where, Nothing, BaseTable.MIN_PAGE_NUMBER, BaseTable.MAX_BATCH_SIZE)
    End Function
    ''' <summary>
    ''' Return a strongly-typed array of ContentUnitTypesRecord records.  
    '''  If there are no records returned, then an empty array is returned.
    ''' </summary>
    ''' <param name="where">A string that forms a where clause into the table to restrict the records returned.
    ''' Formatted according to the rules of a SQL where clause. May be null.</param>
    ''' <param name="orderBy">A string similar to a where clause.
    '''     This is used to order the records returned. May be null.</param>
    ''' <returns>An array of records of type <seecref= "ContentUnitTypesRecord"></seecref> . Never returns NULL.</returns>
    ''' <seealso cref="GetRecords(String,OrderBy,Int32,Int32)" ></seealso>
    ''' <seealso cref="GetRecordCount(String)" ></seealso>

    Public Shared Function GetRecords(ByVal where As String, ByVal orderBy As OrderBy) As ContentUnitTypesRecord()
        Return GetRecords(where, orderBy, BaseTable.MIN_PAGE_NUMBER, BaseTable.MAX_BATCH_SIZE)
    End Function
    ''' <summary>
    ''' Return a strongly-typed array of ContentUnitTypesRecord records.  
    '''  If there are no records returned, then an empty array is returned.
    ''' </summary>
    ''' <param name="where">A string that forms a where clause into the table to restrict the records returned.
    ''' Formatted according to the rules of a SQL where clause. May be null.</param>
    ''' <param name="orderBy">A string similar to a where clause.
    '''     This is used to order the records returned. May be null.</param>
    ''' <returns>An array of records of type <seecref= "ContentUnitTypesRecord"></seecref> . Never returns NULL.</returns>
    ''' <seealso cref="GetRecords(String,OrderBy,Int32,Int32)" ></seealso>
    ''' <seealso cref="GetRecordCount(String)" ></seealso>

    Public Shared Function GetRecords(ByVal where As String, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As ContentUnitTypesRecord()
        Dim whereClause As SqlFilter = Nothing
        ' A where that is Nothing, empty or only whitespace applies no filter, so every row is
        ' read.
        If (where IsNot Nothing) AndAlso (where.Trim() <> "") Then
            whereClause = New SqlFilter(where)
        End If

        Dim recList As ArrayList = ContentUnitTypesTable.Instance.GetRecordList(whereClause, orderBy, pageIndex, pageSize)

        ' ToArray with a type requires each list element to be a ContentUnitTypesRecord, otherwise
        ' the cast fails.
        Dim recArray As ContentUnitTypesRecord() = DirectCast(recList.ToArray(GetType(ContentUnitTypesRecord)), ContentUnitTypesRecord())
        Return recArray
    End Function
    ''' <summary>
    ''' Gets records using a strongly-typed <see cref="WhereClause"></see> object.
    ''' Return a strongly-typed array of ContentUnitTypesRecord records.  
    '''  If there are no records returned, then an empty array is returned.
    ''' </summary>
    ''' <param name="where">A <see cref="WhereClause"></see> object used to restrict the records returned.
    ''' <br></br>If null or the <c>TableName</c> property is set, it is ignored. You should always supply a strongly typed where clause.</param>
    ''' <param name="orderBy">A string similar to a where clause.
    '''     This is used to order the records returned. May be null.</param>
    ''' <param name="pageIndex">The page of records to return. If less than one, the first page is returned.</param>
    ''' <param name="pageSize">The number of records per page.</param>
    ''' <returns>An array of records of type <seecref= "ContentUnitTypesRecord"></seecref> . Never returns NULL.</returns>
    ''' <seealso cref="GetRecords(String,OrderBy,Int32,Int32)" ></seealso>
    ''' <seealso cref="GetRecordCount(String)" ></seealso>

    Public Shared Function GetRecords(ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As ContentUnitTypesRecord()
        Dim recList As ArrayList = ContentUnitTypesTable.Instance.GetRecordList(where.GetFilter(), orderBy, pageIndex, pageSize)

        Dim recArray As ContentUnitTypesRecord() = DirectCast(recList.ToArray(GetType(ContentUnitTypesRecord)), ContentUnitTypesRecord())
        Return recArray
    End Function


    ''' <summary>
    ''' Return the count of the number of ContentUnitTypesRecord records that match the <c>where</c> condition.
    ''' <br />If there are no records which match then 0 is returned.
    ''' </summary>
    ''' <param name="where">A string that forms a where clause into the table to restrict the records counted.
    ''' Formatted according to the rules of a SQL where clause. May be null or an empty string.</param>
    ''' <returns>An int that is the count of the records. Never returns NULL.</returns>
    ''' <seealso cref="GetRecords(String)" ></seealso> 

    Public Shared Function GetRecordCount(ByVal where As String) As Integer
        Dim whereClause As SqlFilter = Nothing
        If (where IsNot Nothing) AndAlso (where.Trim() <> "") Then
            whereClause = New SqlFilter(where)
        End If

        Dim cnt As Integer = CInt(ContentUnitTypesTable.Instance.GetRecordListCount(whereClause, Nothing))
        Return cnt
    End Function
    ''' <summary>
    ''' Gets record count using a strongly-typed <see cref="WhereClause"></see> object.
    '''  Return the count of the number of ContentUnitTypesRecord records that match the <c>where</c> condition.
    '''  <br />If there are no records which match then 0 is returned.
    ''' </summary>
    ''' <param name="where">A <see cref="WhereClause"></see> object used to restrict the records counted.
    ''' <br></br>If null or the <c>TableName</c> property is set, it is ignored. You should always supply a strongly typed where clause.</param>
    ''' <returns>An int that is the count of the records. Never returns NULL.</returns>
    ''' <seealso cref="GetRecords(String)" ></seealso> 

    Public Shared Function GetRecordCount(ByVal where As WhereClause) As Integer
        Dim cnt As Integer = CInt(ContentUnitTypesTable.Instance.GetRecordListCount(where.GetFilter(), Nothing))
        Return cnt
    End Function

    ''' <summary>
    ''' Return a strongly-typed record of type <see cref="ContentUnitTypesRecord"></see>.
    ''' </summary>
    ''' <param name="where">A string that forms a where clause into the table to restrict the records returned.
    ''' Formatted according to the rules of a SQL where clause. May be null or an empty string.</param>
    ''' <returns>A strongly-typed <see cref="ContentUnitTypesRecord"></see> object. May return null if 
    ''' there are no records to return.</returns>
    ''' <remarks>
    ''' <c>GetRecord</c> expects one record to be returned. If there is more than one record returned,
    ''' then it throws a <seecref= "MoreThanOneRecordException"></seecref> with a helpful message. If there are no records returned,
    ''' then it returns null. These semantics make <c>GetRecord</c> useful when retrieving a record
    ''' based on unique column values.
    ''' </remarks>

    Public Shared Function GetRecord(ByVal where As String) As ContentUnitTypesRecord
        Dim orderBy As OrderBy = Nothing

        Return GetRecord(where, orderBy)
    End Function
    ''' <summary>
    ''' Return a strongly-typed record of type <see cref="ContentUnitTypesRecord"></see>.
    ''' </summary>
    ''' <param name="where">Formatted according to the rules of a SQL where clause. May be null or an empty string.</param>
    ''' <param name="orderBy">A string similar to a where clause.
    '''     This is used to order the records returned. <br></br>May be null or an empty string.</param>
    ''' <returns>A strongly-typed <see cref="ContentUnitTypesRecord"></see> object. May return null if 
    ''' there are no records to return.</returns>
    ''' <remarks>
    ''' <c>GetRecord</c> expects one record to be returned. If there is more than one record returned,
    ''' then it throws a <seecref= "MoreThanOneRecordException"></seecref> with a helpful message. If there are no records returned,
    ''' then it returns null. These semantics make <c>GetRecord</c> useful when retrieving a record
    ''' based on unique column values.
    ''' </remarks>
    ''' <seealso cref="GetRecord(String)" ></seealso> 
    Public Shared Function GetRecord(ByVal where As String, ByVal orderBy As OrderBy) As ContentUnitTypesRecord
        Dim whereClause As SqlFilter = Nothing
        If (where IsNot Nothing) AndAlso (where.Trim() <> "") Then
            whereClause = New SqlFilter(where)
        End If

        ' Only one page of MIN_BATCH_SIZE rows is fetched, and only its first element is used. An
        ' empty result returns Nothing.
        Dim recList As ArrayList = ContentUnitTypesTable.Instance.GetRecordList(whereClause, orderBy, BaseTable.MIN_PAGE_NUMBER, BaseTable.MIN_BATCH_SIZE)

        Dim rec As ContentUnitTypesRecord = Nothing
        If recList.Count > 0 Then
            rec = DirectCast(recList(0), ContentUnitTypesRecord)
        End If

        Return rec
    End Function
 
    ''' <summary>
    ''' Return an array of strings of all the values of a given column.
    ''' </summary>
    ''' <param name="col">The <c>Column</c> whose values to return.</param>
    ''' <param name="where">A <see cref="WhereClause"></see> object used to restrict the records counted.
    ''' <br></br>If null or the <c>TableName</c> property is set, it is ignored. You should always supply a strongly typed where clause.</param>
    ''' <param name="orderBy">>Formatted according to the rules of a SQL where clause. May be null or an empty string.</param>
    ''' <param name="maxItems">The maximum number of items to return. 0 indicates no limit.</param>
    ''' <returns>An array of strings. Never returns NULL.</returns>
    Public Shared Function GetValues(ByVal col As BaseColumn, ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal maxItems As Integer) As String()
        Dim sel As New SqlBuilderColumnSelection(False, True)
        sel.AddColumn(col)

        ' maxItems is passed as the page size of the first page.
        Return ContentUnitTypesTable.Instance.GetColumnValues(sel, where.GetFilter(), orderBy, BaseTable.MIN_PAGE_NUMBER, maxItems)
    End Function

    Public Shared Function GetDataTable(ByVal where As String) As System.Data.DataTable
        Dim recArray As ContentUnitTypesRecord() = GetRecords(where)

        ' The rows come from GetRecords, so the same default page and batch limits apply to the
        ' DataTable.
        Return ContentUnitTypesTable.Instance.CreateDataTable(recArray, Nothing)
    End Function

    Public Shared Function GetDataTable(ByVal where As String, ByVal orderBy As OrderBy) As System.Data.DataTable
        Dim recArray As ContentUnitTypesRecord() = GetRecords(where, orderBy)

        Return ContentUnitTypesTable.Instance.CreateDataTable(recArray, Nothing)
    End Function

    Public Shared Function GetDataTable(ByVal where As String, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As System.Data.DataTable
        Dim recArray As ContentUnitTypesRecord() = GetRecords(where, orderBy, pageIndex, pageSize)

        Return ContentUnitTypesTable.Instance.CreateDataTable(recArray, Nothing)
    End Function

    Public Shared Sub DeleteRecords(ByVal where As String)
        ' In VB, comparing a String to Nothing is also true for "". A blank or whitespace where
        ' returns without deleting, so this method never deletes the whole table.
        If (where = Nothing) OrElse (where.Trim() = "") Then
            Return
        End If

        Dim whereClause As New SqlFilter(where)

        ContentUnitTypesTable.Instance.DeleteRecordList(whereClause)
    End Sub

    Public Shared Function Export(ByVal where As String) As String
        Dim whereClause As SqlFilter = Nothing
        If (where IsNot Nothing) AndAlso (where.Trim() <> "") Then
            whereClause = New SqlFilter(where)
        End If

        ' With no filter, every row is exported.
        Return ContentUnitTypesTable.Instance.ExportRecordData(whereClause)

    End Function
    Public Shared Function Export(ByVal where As WhereClause) As String
        
        Dim whereFilter As BaseFilter = Nothing
        ' Unlike the other WhereClause overloads, a Nothing where is accepted here and exports all
        ' rows.
        If where IsNot Nothing Then
            whereFilter = where.GetFilter()
        End If

        Return ContentUnitTypesTable.Instance.ExportRecordData(whereFilter)
    End Function

    ''' <summary>
    ''' Get the sum of the values of a given column.
    ''' </summary>
    ''' <returns>A string representing the column sum.  
    ''' May return empty string if there are no items or the sum is 0. 
    ''' Never returns NULL.
    ''' </returns>
    ''' <seealso cref="GetCount(BaseColumn, WhereClause, OrderBy, Int32, Int32)" ></seealso>
    Public Shared Function GetSum(ByVal col As BaseColumn, ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String


        ' Produces one aggregated value for the column rather than a list of rows. The result
        ' comes back as a string.
        Dim sel As New SqlBuilderColumnSelection(False, False)
        sel.AddColumn(col, SqlBuilderColumnOperation.OperationType.Sum)
        Dim ret As String = ContentUnitTypesTable.Instance.GetColumnStatistics(sel, where.GetFilter(), orderBy, pageIndex, pageSize)

        Return ret

    End Function
    ''' <summary>
    ''' Get the count of the values of a given column.  
    ''' Count will return a string representing count of the data in the column.
    ''' Column values that are NULL are ignored.
    ''' </summary>
    ''' <param name="col">The column whose values will be count.</param>
    ''' <param name="where">A <see cref="WhereClause"></see> object used to restrict the records sumed.
    ''' <br></br>If null or the TableName property is set, it is ignored. You should always supply a strongly typed where clause.</param>
    ''' <param name="orderBy">A string similar to a where clause.
    ''' </param>
    ''' <param name="pageIndex">The page of records to return. If less than one, the first page is returned.</param>
    ''' <param name="pageSize">The number of records per page.</param>
    ''' <returns>A string representing the column count.  
    ''' <br>May return empty string if there are no items or the count is 0.</br>
    ''' Never returns NULL.
    ''' </returns>
    ''' <seealso cref="GetSum(BaseColumn, WhereClause, OrderBy, Int32, Int32)" ></seealso>
    Public Shared Function GetCount(ByVal col As BaseColumn, ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String


        ' Same as GetSum, but with a Count operation on the column.
        Dim sel As New SqlBuilderColumnSelection(False, False)
        sel.AddColumn(col, SqlBuilderColumnOperation.OperationType.Count)
        Dim ret As String = ContentUnitTypesTable.Instance.GetColumnStatistics(sel, where.GetFilter(), orderBy, pageIndex, pageSize)

        Return ret

    End Function

    Public Shared Function GetColumns() As BaseColumn()

        Return ContentUnitTypesTable.Instance.TableDefinition.Columns
    End Function

    Public Shared Function GetColumnList() As ColumnList

        Return ContentUnitTypesTable.Instance.TableDefinition.ColumnList
    End Function

    Public Shared Function CreateNewRecord() As IRecord

        Return ContentUnitTypesTable.Instance.CreateRecord()
    End Function

    Public Shared Function CreateNewRecord(ByVal tempId As String) As IRecord

        Return ContentUnitTypesTable.Instance.CreateRecord(tempId)
    End Function

    Public Shared Function isReadOnlyColumn(ByVal columnName As String) As Boolean
        Dim col As BaseColumn = ContentUnitTypesTable.GetColumn(columnName)
        ' An unknown column name is reported as read-only, so callers never write to a column that
        ' is not in the definition.
        If Not IsNothing(col) Then
            Return col.IsValuesReadOnly
        Else
            Return True
        End If

    End Function

    Public Shared Function GetColumn(ByVal uniqueColumnName As String) As BaseColumn
        ' The lookup is by unique name, not internal name.
        Dim col As BaseColumn = ContentUnitTypesTable.Instance.TableDefinition.ColumnList.GetByUniqueName(uniqueColumnName)
        Return col
    End Function

    Public Shared Function GetRecord(ByVal id As String, ByVal bMutable As Boolean) As ContentUnitTypesRecord
        Return DirectCast(ContentUnitTypesTable.Instance.GetRecordData(id, bMutable), ContentUnitTypesRecord)
    End Function


    Public Shared Function GetRecord(ByVal id As BaseClasses.Data.KeyValue, ByVal bMutable As Boolean) As ContentUnitTypesRecord
        Return DirectCast(ContentUnitTypesTable.Instance.GetRecordData(id, bMutable), ContentUnitTypesRecord)
    End Function

        ''' <summary>
        ''' Adds a new record to the ContentUnitTypes table and
        ''' returns a Keyvalue object that can be used to instantiate the record.
        ''' </summary>
    Public Function NewRecord(ByVal ContentUnitTypeIDValue As String, ByVal ContentUnitTypeValue As String) As BaseClasses.Data.KeyValue

        ' Both values go through SetString, including the numeric ID column. The column performs
        ' any conversion from string.
        Dim rec As IPrimaryKeyRecord = Me.CreateRecord()
        rec.SetString(ContentUnitTypeIDValue, ContentUnitTypeIDColumn)
        rec.SetString(ContentUnitTypeValue, ContentUnitTypeColumn)
        rec.Create()

        ' GetID is read after Create, so the key returned belongs to the row that Create stored.
        Dim pk As KeyValue = rec.GetID()

        Return pk
    End Function

    Public Shared Sub DeleteRecord(ByVal kv As BaseClasses.Data.KeyValue)
        ContentUnitTypesTable.Instance.DeleteOneRecord(kv)
    End Sub

    Public Shared Function DoesRecordExist(ByVal kv As BaseClasses.Data.KeyValue) As Boolean
        ' A database error from GetRecord is passed on; any other exception counts as not found.
        Dim found As Boolean = True

        Try
            ContentUnitTypesTable.GetRecord(kv, False)
        Catch ex As System.Data.Common.DbException
            Throw
        Catch ex As Exception
            found = False
        End Try

        Return found

    End Function


    ' Return primary key values
    
    Public Shared Function GetPrimaryKeyColumns() As ColumnList
        ' Returns Nothing when the definition has no primary key.
        If Not IsNothing(ContentUnitTypesTable.Instance.TableDefinition.PrimaryKey) Then
            Return DirectCast(ContentUnitTypesTable.Instance.TableDefinition.PrimaryKey, BaseKey).Columns
        End If
        Return Nothing
    End Function
    
    Public Shared Function GetKeyValue(ByVal key As Object) As KeyValue
        Dim keyValue As KeyValue = Nothing
        ' Without a primary key, keyValue stays Nothing and is returned as is.
        If Not IsNothing(ContentUnitTypesTable.Instance.TableDefinition.PrimaryKey) Then
            Dim isCompositeKey As Boolean = False
            isCompositeKey = DirectCast(ContentUnitTypesTable.Instance.TableDefinition.PrimaryKey, BaseKey).IsCompositeKey()
            ' The composite path needs both a composite key and an array argument. Any other key
            ' is parsed as a single string.
            If isCompositeKey AndAlso key.GetType().IsArray Then
                keyValue = New KeyValue()
                Dim compositeKeyName As String = ""
                Dim keyArray As System.Array = DirectCast(key, System.Array)
                If Not IsNothing(keyArray) Then
                    Dim len As Integer = keyArray.Length
                    Dim cols As ColumnList = DirectCast(ContentUnitTypesTable.Instance.TableDefinition.PrimaryKey, BaseKey).Columns
                    Dim colCnt As Integer = 0
                    For Each col As BaseColumn In cols
                        ' Array elements are matched to key columns by position. An array shorter
                        ' than the column list makes GetValue throw, and any extra elements are
                        ' ignored.
                        Dim value As String = CType(keyArray.GetValue(colCnt), String)
                        ' Views are keyed by column UniqueName, while tables use InternalName.
                        If ContentUnitTypesTable.Instance.TableDefinition.TableType = TableDefinition.TableTypes.DatabaseView Then
                            keyValue.AddElement(col.UniqueName, value)
                        Else
                            keyValue.AddElement(col.InternalName, value)
                        End If
                        colCnt = colCnt + 1
                    Next
                End If
            Else
                keyValue = ContentUnitTypesTable.Instance.TableDefinition.PrimaryKey.ParseValue(CType(key, String))
            End If
        End If
        Return keyValue
    End Function

    
End Class
End Namespace
