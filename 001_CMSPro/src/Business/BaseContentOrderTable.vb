Imports BaseClasses
Imports BaseClasses.Data

Namespace Business


''' <summary>
'''   The generated superclass for the <see cref="ContentOrderTable"></see> class.
''' </summary>
''' <remarks>
''' This class is not intended to be instantiated directly.  To obtain an instance of this class, 
''' use the methods of the <see cref="ContentOrderTable"></see> class.
''' </remarks>
''' <seealso cref="ContentOrderTable"></seealso>

<Serializable()> _
Public Class BaseContentOrderTable
    Inherits PrimaryKeyTable

    ''' <summary>
    ''' Initialize is Overridable and called from here, so an override in a derived class runs
    ''' before that class's own field initializers have run.
    ''' </summary>
    Protected Sub New()
        Initialize()
    End Sub

    ''' <summary>
    ''' Instance field initializers run before the constructor body, so this string is set by the
    ''' time New calls Initialize.
    ''' </summary>
    Private ReadOnly TableDefinitionString As String = _
           ContentOrderDefinition.GetXMLString()

    ''' <summary>
    ''' This constructor helps the BaseTable.CreateInstance method 
    ''' to set the TableDefinition property.
    ''' </summary>
    Protected Overridable Sub Initialize()
        Dim metaData As New XmlTableDefinition(TableDefinitionString)
        Me.TableDefinition = New TableDefinition
        ' CreateQualifiedName only joins the two parts, giving "CMSPro.Business.ContentOrderTable,
        ' App_Code"; the class must keep that full name and live in App_Code for the name to
        ' resolve.
        Me.TableDefinition.TableClassName = System.Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.ContentOrderTable")
        ' InitializeTableDefinition is handed the new, empty TableDefinition to fill, so it must
        ' be created first.
        metaData.InitializeTableDefinition(Me.TableDefinition)
        
        ' The connection name comes from the definition XML and must be set before the adapter
        ' below copies it.
        Me.ConnectionName = metaData.GetConnectionName()
                
        Me.RecordClassName = System.Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.ContentOrderRecord")
        
        Me.ApplicationName = "App_Code"

        Me.DataAdapter = New CMSPro.Data.ContentOrderSqlTable

        ' The adapter gets the same connection and application names as the table, so both use the
        ' same connection.
        CType(Me.DataAdapter, CMSPro.Data.ContentOrderSqlTable).ConnectionName = Me.ConnectionName
        
        CType(Me.DataAdapter, CMSPro.Data.ContentOrderSqlTable).ApplicationName = Me.ApplicationName

        ' Runs last because the adapter must exist before its AdapterMetaData can be read.
        Me.TableDefinition.AdapterMetaData = Me.DataAdapter.AdapterMetaData
    End Sub


    Public ReadOnly Property OrderByIDColumn() As NumberColumn
        Get
            Dim retColumn As NumberColumn
            ' The index is the column's ColumnNum in ContentOrderDefinition: 0 is OrderByID, 1
            ' OrderByText, 2 OrderBySQL. Reordering the XML columns makes these casts fail or hand
            ' back the wrong column.
            retColumn = CType(Me.TableDefinition.ColumnList(0), NumberColumn)
            Return retColumn
        End Get
    End Property

    ''' <summary>
    '''   The Order By.
    ''' </summary>
    Public Shared ReadOnly Property OrderByID() As NumberColumn
        Get
            Dim column As NumberColumn
            column = ContentOrderTable.Instance.OrderByIDColumn
            Return column
        End Get
    End Property

    Public ReadOnly Property OrderByTextColumn() As StringColumn
        Get
            Dim retColumn As StringColumn
            retColumn = CType(Me.TableDefinition.ColumnList(1), StringColumn)
            Return retColumn
        End Get
    End Property

    ''' <summary>
    '''   The Order By Text.
    ''' </summary>
    Public Shared ReadOnly Property OrderByText() As StringColumn
        Get
            Dim column As StringColumn
            column = ContentOrderTable.Instance.OrderByTextColumn
            Return column
        End Get
    End Property

    Public ReadOnly Property OrderBySQLColumn() As StringColumn
        Get
            Dim retColumn As StringColumn
            retColumn = CType(Me.TableDefinition.ColumnList(2), StringColumn)
            Return retColumn
        End Get
    End Property

    ''' <summary>
    '''   The Order By SQL.
    ''' </summary>
    Public Shared ReadOnly Property OrderBySQL() As StringColumn
        Get
            Dim column As StringColumn
            column = ContentOrderTable.Instance.OrderBySQLColumn
            Return column
        End Get
    End Property


    ''' <summary>
    '''   Returns an array of all records that match the request.
    ''' </summary>
    ''' <param name="where">A Sql Where clause indicating what records to act on</param>
    ''' <returns>An array of ContentOrderRecord objects</returns>
    ''' <seealso cref="GetRecords(string, OrderBy, int, int)"></seealso>
    ''' <example>
    ''' This get records assumes that you have already created a sql clause
    ''' <code>
    '''   Dim strSqlClause as string = ContentOrder.OrderByID + " = 5"
    '''
    '''   Dim myContentOrderRecord as ContentOrderRecord = ContentOrderTable.GetRecord(strSqlClause)
    '''   Dim myContentOrderRecords() as ContentOrderRecord = ContentOrderTable.GetRecords(strSqlClause)
    ''' </code>
    ''' </example>
    Public Shared Function GetRecords(ByVal where As String) As ContentOrderRecord()
        ' First page at MAX_BATCH_SIZE, so the result holds at most MAX_BATCH_SIZE rows even when
        ' more match.
        Return GetRecords(where, Nothing, BaseTable.MIN_PAGE_NUMBER, BaseTable.MAX_BATCH_SIZE)
    End Function

    ''' <summary>
    '''   Returns an array of all records that match the request.
    ''' </summary>
    ''' <param name="where">A Sql Where clause indicating what records to act on</param>
    ''' <param name="orderBy">A SQL Order By clause to apply to the query</param>
    ''' <returns>An array of ContentOrderRecord objects </returns>
    ''' <seealso cref="GetRecords(string, OrderBy, int, int)"></seealso>
    Public Shared Function GetRecords(ByVal where As String, _
                                      ByVal orderBy As OrderBy) As ContentOrderRecord()
        Return GetRecords(where, orderBy, BaseTable.MIN_PAGE_NUMBER, BaseTable.MAX_BATCH_SIZE)
    End Function

    ''' <summary>
    '''   Returns an array of all records that match the request.
    ''' </summary>
    ''' <param name="where">A Sql Where clause indicating what records to act on</param>
    ''' <param name="orderBy">A SQL Order By clause to apply to the query</param>
    ''' <param name="pageIndex">Indicates the 'page' to return from the total available rows</param>
    ''' <param name="pageSize">Indicates the number of rows that make up a 'page'</param>
    ''' <returns>An array of ContentOrderRecord objects </returns>
    ''' <example>
    ''' Get a listing of all records in the ContentOrder with the "OrderByText" column 
    ''' containing the letter "A", showing just the first 5 that match rather than
    ''' the complete list.  When calling this method pageIndex is used to identify the 
    ''' records to load. A pageIndex of 1 indicates the first pageSize of records in the database
    ''' would be returned.  If you have a pageSize of 5, a pageIndex of 1 would get records 1-5.  A 
    ''' pageIndex of 2 with a pageSize of 5 would get records 6-10.
    ''' 
    ''' The OrderBy parameter can be created using the NEW syntax or by the class's 
    ''' CreateOrderBy method.
    ''' <code>
    '''   Dim myContentOrderRecords() as ContentOrderRecords
    '''   myContentOrderRecords = ContentOrderTable.GetRecords( _
    '''     ContentOrder.OrderByText.BeginsWith("A"), _
    '''     new OrderBy(false, true, ContentOrder.OrderByText), _
    '''     1, 5)
    ''' </code>
    ''' </example>
    Public Shared Function GetRecords(ByVal where As String, _
                                      ByVal orderBy As OrderBy, _
                                      ByVal pageIndex As Integer, _
                                      ByVal pageSize As Integer) _
                                                 As ContentOrderRecord()
        Dim whereClause As SqlFilter = Nothing
        ' Nothing, "" and whitespace-only input such as "   " all leave the filter as Nothing, so
        ' every row is selected.
        If Not where Is Nothing AndAlso Not where.Trim() = "" Then
            whereClause = New SqlFilter(where)
        End If
        Dim recList As ArrayList = ContentOrderTable.Instance.GetRecordList(whereClause, orderBy, pageIndex, pageSize)
        ' An empty result gives an empty array, not Nothing. ToArray throws InvalidCastException
        ' if any list element is not a ContentOrderRecord.
        Return CType(recList.ToArray(GetType(ContentOrderRecord)), ContentOrderRecord())
    End Function

       
    ''' <summary>
    '''   Returns an array of all records that match the request.
    ''' </summary>
    ''' <param name="where">A WhereClause that contains the filter information for the SELECT</param>
    ''' <param name="orderBy">A SQL Order By clause to apply to the query</param>
    ''' <param name="pageIndex">Indicates the 'page' to return from the total available rows</param>
    ''' <param name="pageSize">Indicates the number of rows that make up a 'page'</param>
    ''' <returns>An array of ContentOrderRecord objects </returns>
    ''' <seealso cref="GetRecords(string, OrderBy, int, int)"></seealso>
    Public Shared Function GetRecords(ByVal where As WhereClause, _
                                      ByVal orderBy As OrderBy, _
                                      ByVal pageIndex As Integer, _
                                      ByVal pageSize As Integer) _
                                    As ContentOrderRecord()

        ' where must not be Nothing, since GetFilter is called on it directly; Export(WhereClause)
        ' is the overload that accepts Nothing as no filter.
        Dim recList As ArrayList = ContentOrderTable.Instance.GetRecordList(where.GetFilter(), orderBy, pageIndex, pageSize)
        Return CType(recList.ToArray(GetType(ContentOrderRecord)), ContentOrderRecord())
    End Function

    ''' <summary>
    '''   Returns the number of records that match the request.
    ''' </summary>
    ''' <param name="where">A Sql Where clause indicating what records to act on</param>
    ''' <returns>The number of matching records</returns>
    Public Overloads Shared Function GetRecordCount(ByVal where As String) As Integer
        Dim whereClause As SqlFilter = Nothing
        If Not where Is Nothing AndAlso Not where.Trim() = "" Then
            whereClause = New SqlFilter(where)
        End If
        ' If the count comes back as a type wider than Integer, CType throws OverflowException
        ' above 2,147,483,647 instead of truncating.
        Return CType(ContentOrderTable.Instance.GetRecordListCount(whereClause, Nothing), Integer)
    End Function

    ''' <summary>
    '''   Returns the number of records that match the request.
    ''' </summary>
    ''' <param name="where">A WhereClause that contains the filter information for the SELECT</param>
    ''' <returns>The number of matching records</returns>
    Public Overloads Shared Function GetRecordCount(ByVal where As WhereClause) As Integer
        ' where must not be Nothing here, since GetFilter is called on it.
        Return CType(ContentOrderTable.Instance.GetRecordListCount(where.GetFilter(), Nothing), Integer)
    End Function


    ''' <summary>
    '''   Returns a record.
    ''' </summary>
    ''' <param name="where">A Sql Where clause indicating what records to act on</param>
    ''' <returns>A ContentOrderRecord object, Nothing if the record is not found</returns>
    Public Shared Function GetRecord(ByVal where As String) As ContentOrderRecord
        Dim orderBy As OrderBy = Nothing
        ' The typed local makes this bind to GetRecord(String, OrderBy); a bare Nothing also
        ' converts to Boolean and could match GetRecord(String, Boolean), which looks the record
        ' up by key instead.
        Return GetRecord(where, orderBy)
    End Function

    ''' <summary>
    '''   Returns a record.
    ''' </summary>
    ''' <param name="where">A Sql Where clause indicating what records to act on</param>
    ''' <param name="orderBy">A SQL order by clause to apply to the query</param>
    ''' <returns>A ContentOrderRecord object, Nothing if the record is not found</returns>
    Public Shared Function GetRecord(ByVal where As String, _
                                     ByVal orderBy As OrderBy) _
                                            As ContentOrderRecord
        Dim whereClause As SqlFilter = Nothing
        If Not where Is Nothing AndAlso Not where.Trim() = "" Then
            whereClause = New SqlFilter(where)
        End If

        ' Only element 0 of the first page is kept, so when several rows match, orderBy decides
        ' which one is returned; no match returns Nothing.
        Dim recList As ArrayList = ContentOrderTable.Instance.GetRecordList(whereClause, orderBy, BaseTable.MIN_PAGE_NUMBER, BaseTable.MIN_BATCH_SIZE)

        Dim rec As ContentOrderRecord = Nothing
        If recList.Count > 0 Then
            rec = CType(recList(0), ContentOrderRecord)
        End If

        Return rec
    End Function

    ''' <summary>
    '''  Returns an array of record from a single column, the records returned match the criteria 
    ''' specified by the where clause and orderBy parameter.
    ''' </summary>
    ''' <param name="col">The column to select</param>
    ''' <param name="where">Specifies the criteria the record must match in order to be returned</param>
    ''' <param name="orderBy">Specifies the sorting order of the records returned</param>
    ''' <param name="maxItems">Integer specifying the maximum number or records returned</param>
    ''' <returns>A string array of values</returns>
    Public Shared Function GetValues(ByVal col As BaseColumn, _
                                     ByVal where As WhereClause, _
                                     ByVal orderBy As OrderBy, _
                                     ByVal maxItems As Integer) As String()
        Dim selection As New SqlBuilderColumnSelection(False, True)
        selection.AddColumn(col)
        ' maxItems is passed as the page size of the first page, so at most maxItems values come
        ' back; where must not be Nothing.
        Dim tempArray As String() = ContentOrderTable.Instance.GetColumnValues(selection, where.GetFilter(), orderBy, BaseTable.MIN_PAGE_NUMBER, maxItems)
        Return tempArray
    End Function

    ''' <summary>
    '''   Returns an array of all records that match the request.
    ''' </summary>
    ''' <param name="where">A Sql Where clause indicating what records to act on</param>
    ''' <returns>A populated instance of DataTable</returns>
    ''' <seealso cref="GetRecords(string, OrderBy, int, int)"></seealso>
    Public Shared Function GetDataTable(ByVal where As String) As DataTable
        ' Goes through the one-argument GetRecords, so the table holds at most MAX_BATCH_SIZE
        ' rows.
        Dim recArray() As ContentOrderRecord = ContentOrderTable.GetRecords(where)
        Return ContentOrderTable.Instance.CreateDataTable(recArray, Nothing)
    End Function

    ''' <summary>
    '''   Returns an array of all records that match the request.
    ''' </summary>
    ''' <param name="where">A Sql Where clause indicating what records to act on</param>
    ''' <param name="orderBy">A SQL order by clause to apply to the query</param>
    ''' <returns>A populated instance of DataTable</returns>
    ''' <seealso cref="GetRecords(string, OrderBy, int, int)"></seealso>
    Public Shared Function GetDataTable(ByVal where As String, _
                                        ByVal orderBy As OrderBy) _
                                               As DataTable
        Dim recArray() As ContentOrderRecord = ContentOrderTable.GetRecords(where, orderBy)
        Return ContentOrderTable.Instance.CreateDataTable(recArray, Nothing)
    End Function

    ''' <summary>
    '''   Returns an array of all records that match the request.
    ''' </summary>
    ''' <param name="where">A Sql Where clause indicating what records to act on</param>
    ''' <param name="orderBy">A SQL order by clause to apply to the query</param>
    ''' <param name="pageIndex">Indicates the 'page' to return from the total available rows</param>
    ''' <param name="pageSize">Indicates the number of rows that make up a 'page'</param>
    ''' <returns>A populated instance of DataTable</returns>
    ''' <seealso cref="GetRecords(string, OrderBy, int, int)"></seealso>
    Public Shared Function GetDataTable(ByVal where As String, _
                                        ByVal orderBy As OrderBy, _
                                        ByVal pageIndex As Integer, _
                                        ByVal pageSize As Integer) _
                                               As DataTable
        Dim recArray() As ContentOrderRecord = ContentOrderTable.GetRecords(where, orderBy, pageIndex, pageSize)
        Return ContentOrderTable.Instance.CreateDataTable(recArray, Nothing)
    End Function

    ''' <summary>
    '''   This method deletes records that match a set of criteria.
    ''' </summary>
    ''' <param name="where">A Sql where clause indicating the records to delete.</param>
    ''' <remarks>E.g.
    '''   ContentOrderTable.DeleteRecords(ContentOrder.OrderByID.Equals(5))
    ''' </remarks>
    Public Shared Sub DeleteRecords(ByVal where As String)

        ' A Nothing or blank where deletes nothing and returns, while the read and export methods
        ' treat the same input as no filter and act on every row. Comparing a String to Nothing
        ' with = is also true for "", and OrElse keeps Trim from running on Nothing.
        If (where = Nothing) OrElse where.Trim() = "" Then
            Return
        End If

        Dim whereClause As SqlFilter = New SqlFilter(where)

        ContentOrderTable.Instance.DeleteRecordList(whereClause)
    End Sub

    ''' <summary>
    '''   Export the records as XML data.
    ''' </summary>
    ''' <param name="where">A Sql Where clause indicating what records to act on</param>
    ''' <returns>An String that contains the xml data for the records</returns>
    Public Shared Function Export(ByVal where As String) As String
        Dim wc As SqlFilter = Nothing
        If Not where Is Nothing AndAlso Not where.Trim() = "" Then
            ' Blank where means no filter, so the export covers every row; DeleteRecords treats
            ' the same input as a no-op.
            wc = New SqlFilter(where)
        End If
        Return ContentOrderTable.Instance.ExportRecordData(wc)
    End Function

    ''' <summary>
    '''   Export the records as XML data.
    ''' </summary>
    ''' <param name="where">A Sql Where clause indicating what records to act on</param>
    ''' <returns>An String that contains the xml data for the records</returns>
    Public Shared Function Export(ByVal where As WhereClause) As String
        Dim wc As BaseFilter = Nothing
        ' Nothing is allowed here and exports every row.
        If Not where Is Nothing Then
            wc = where.GetFilter()
        End If
        Return ContentOrderTable.Instance.ExportRecordData(wc)
    End Function

    ''' <summary>
    '''   Returns a statistic of the values accross the entire dataset defined by the where,  orderBy, 
    '''   PageIndex and PageSize parameters. 
    ''' 
    ''' Valid operations include 'SUM','AVERAGE', 'MIN', 'MAX'
    ''' </summary>
    Public Overloads Shared Function GetSum(ByVal col As BaseColumn, _
                        ByVal where As WhereClause, _
                                        ByVal orderBy As OrderBy, _
                                             ByVal pageIndex As Integer, _
                                               ByVal pageSize As Integer) As String
        Dim stats As New SqlBuilderColumnSelection(False, False)
        stats.AddColumn(col, SqlBuilderColumnOperation.OperationType.SUM)
        ' This overload always applies SUM over the rows chosen by where, orderBy, pageIndex and
        ' pageSize, and returns the statistic as a string; where must not be Nothing.
        Dim result As String = ContentOrderTable.Instance.GetColumnStatistics(stats, where.GetFilter(), orderBy, pageIndex, pageSize)
        Return result
    End Function

    ''' <summary>
    '''   Returns a statistic of the values accross the entire dataset defined by the where, 
    '''  orderBy, pageIndex and pageSize parameters. 
    ''' 
    ''' Valid operations include 'COUNT','SUM','AVERAGE', 'MIN', 'MAX'
    ''' </summary>
    Public Overloads Shared Function GetCount(ByVal col As BaseColumn, _
                        ByVal where As WhereClause, _
                                        ByVal orderBy As OrderBy, _
                                             ByVal pageIndex As Integer, _
                                              ByVal pageSize As Integer) As String
        Dim stats As New SqlBuilderColumnSelection(False, False)
        stats.AddColumn(col, SqlBuilderColumnOperation.OperationType.COUNT)
        ' This overload always applies COUNT and returns the result as a string; where must not be
        ' Nothing.
        Dim result As String = ContentOrderTable.Instance.GetColumnStatistics(stats, where.GetFilter(), orderBy, pageIndex, pageSize)
        Return result
    End Function

    ''' <summary>
    '''   Returns an array of all the columns in the table
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetColumns() As BaseColumn()
        Return ContentOrderTable.Instance.TableDefinition.Columns
    End Function

    ''' <summary>
    '''   Returns the ColumnList object that contains all the columns in the table
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetColumnList() As ColumnList
        Return ContentOrderTable.Instance.TableDefinition.ColumnList
    End Function


    ''' <summary>
    '''  Creates a new record
    ''' </summary>
    ''' <returns>An IRecord Object</returns>
    ''' <remarks>
    ''' </remarks>
    Public Overloads Shared Function CreateNewRecord() As IRecord
        Return ContentOrderTable.Instance.CreateRecord()
    End Function


    ''' <summary>
    '''  Creates a new record with the temporary ID that is passed in
    ''' </summary>
    ''' <returns>An IRecord Object</returns>
    ''' <remarks>
    ''' </remarks>
    Public Overloads Shared Function CreateNewRecord(ByVal tempId As String) As IRecord
        Return ContentOrderTable.Instance.CreateRecord(tempId)
    End Function

    ''' <summary>
    '''   Checks whether a column is read only.
    ''' </summary>
    ''' <param name="columnName">The column name to check</param>
    ''' <returns>A boolean that specified if the column is read only or not</returns>
    Public Shared Function isReadOnlyColumn(ByVal columnName As String) As Boolean
        Dim bc As BaseColumn = GetColumn(columnName)
        If Not IsNothing(bc) Then
            Return bc.IsValuesReadOnly
        Else
            'Since a column is not found in ContentOrder, then it must be read only,
            'When in fact this column could exist in the DB but is different than the
            'generated code.  Perhaps the generated code is stale.
            Return True
        End If
    End Function

    ''' <summary>
    '''   Given a unique column name, returns ther Column object
    ''' </summary>
    ''' <returns>A Column object</returns>
    Public Shared Function GetColumn(ByVal uniqueColumnName As String) As BaseColumn
        Dim retColumn As BaseColumn = ContentOrderTable.Instance.TableDefinition.ColumnList.GetByUniqueName(uniqueColumnName)
        Return retColumn
    End Function


#Region "Convenience methods to get/set the values of fields available in this table."

    ''' <summary>
    '''   Returns an instance of ContentOrderRecord for the record identified by the passed key value
    ''' </summary>
    ''' <param name="id">A value(s) that indicates which record to retrieve.</param>
    ''' <returns></returns>
    Public Shared Function GetRecord(ByVal id As String, _
                                  ByVal bMutable As Boolean) _
                           As ContentOrderRecord

        Return CType(ContentOrderTable.Instance.GetRecordData(id, bMutable), ContentOrderRecord)
    End Function

    ''' <summary>
    '''   Returns an instance of ContentOrderRecord for the record identified by the passed key value
    ''' </summary>
    ''' <param name="id">A KeyValue object that uniquely identifies the record to retrieve.</param>
    ''' <returns>ContentOrderRecord</returns>
    Public Shared Function GetRecord(ByVal id As KeyValue, _
                                  ByVal bMutable As Boolean) _
                           As ContentOrderRecord
        Return CType(ContentOrderTable.Instance.GetRecordData(id, bMutable), ContentOrderRecord)

    End Function

    ''' <summary>
    ''' Creates a new record and assigns it a keyvalue
    ''' </summary>
    ''' <param name="OrderByIDValue">A value for the OrderByID column.</param>
    ''' <param name="OrderByTextValue">A value for the OrderByText column.</param>
    ''' <param name="OrderBySQLValue">A value for the OrderBySQL column.</param>
    ''' <returns>The KeyValue of the new record</returns>
    Public Function NewRecord _
                (ByVal OrderByIDValue As String _
                , ByVal OrderByTextValue As String _
                , ByVal OrderBySQLValue As String) As KeyValue

        Dim rec As IPrimaryKeyRecord = CType(Me.CreateRecord, IPrimaryKeyRecord)
        ' The definition marks OrderByID as an int primary key that is unique and not an identity
        ' column, so the caller must supply it. OrderByText and OrderBySQL are required, not null
        ' and varchar(50). All three values arrive as strings.
        rec.SetString(OrderByIDValue, Me.OrderByIDColumn)
        rec.SetString(OrderByTextValue, Me.OrderByTextColumn)
        rec.SetString(OrderBySQLValue, Me.OrderBySQLColumn)

        ' Call Create() to persist the record
        rec.Create()

        ' Read only after Create has persisted the record.
        Dim idValue As KeyValue = rec.GetID()
        Return idValue

    End Function


    ''' <summary>
    '''   Deletes the database record that matches the passed keyvalue object.
    ''' </summary>
    ''' <param name="kv">A KeyValue that identifies the record to delete</param>
    Public Overloads Shared Sub DeleteRecord(ByVal kv As KeyValue)
        ContentOrderTable.Instance.DeleteOneRecord(kv)
    End Sub

    ''' <summary>
    '''   A method to test if a record for a given key value exists.
    ''' </summary>
    ''' <param name="kv">The KeyValue of the record to load</param>
    ''' <returns>boolean</returns>
    ''' <remarks>
    ''' Overloaded.
    ''' </remarks>
    Public Overloads Shared Function DoesRecordExist(ByVal kv As KeyValue) As Boolean

        Dim returnVal As Boolean = True

        ' A database error from GetRecord, such as a lost connection or timeout, is passed on to
        ' the caller; any other exception makes this return False.
        Try
            ' Attempt to load the Record
            GetRecord(kv, False)

        Catch ex As System.Data.Common.DbException
            Throw
        Catch ex As Exception
            returnVal = False
        End Try

        Return returnVal

    End Function

    ''' <summary>
    '''   Returns the list of columns contained in the primary key
    ''' </summary>
    ''' <returns>ColumnList</returns>
    Public Overloads Shared Function GetPrimaryKeyColumns() As ColumnList
        ' Returns Nothing when the definition has no primary key.
        If Not ContentOrderTable.Instance.TableDefinition.PrimaryKey Is Nothing Then
            Return ContentOrderTable.Instance.TableDefinition.PrimaryKey.Columns
        End If
        Return Nothing
    End Function

#End Region

#Region "GetKeyValue"

    Public Shared Function GetKeyValue(ByVal key As Object) As KeyValue

        Dim kv As KeyValue = Nothing

        If Not ContentOrderTable.Instance.TableDefinition.PrimaryKey Is Nothing Then
            Dim isCompositeKey As Boolean = False
            isCompositeKey = CType(ContentOrderTable.Instance.TableDefinition.PrimaryKey, BaseClasses.Data.BaseKey).IsCompositeKey
            ' Only an array key on a composite-key table takes this path; any other key is
            ' converted to a string and parsed by the primary key. The definition marks only
            ' OrderByID as a key column.
            If isCompositeKey AndAlso key.GetType.IsArray Then
                kv = New KeyValue()
                Dim paramString As String = ""
                Dim array As System.Array = CType(key, System.Array)
                If Not array Is Nothing Then
                    Dim size As Integer = array.Length

                    Dim columns As ColumnList = CType(ContentOrderTable.Instance.TableDefinition.PrimaryKey, BaseClasses.Data.BaseKey).Columns
                    Dim currentColumn As BaseColumn
                    Dim i As Integer = 0
                    Dim val As String

                    ' Array elements are matched to key columns by position: for key columns (A,
                    ' B), {"5", "x"} gives A = 5 and B = x. An array shorter than the column list
                    ' throws once GetValue runs past its end; extra elements are ignored.
                    For Each currentColumn In columns
                        val = CType(array.GetValue(i), String)
                       
                        ' Stored-procedure tables name key elements by UniqueName, others by
                        ' InternalName, which is the column's number string in the definition,
                        ' such as "0" for OrderByID.
                        If ContentOrderTable.Instance.TableDefinition.TableType = TableDefinition.TableTypes.STORED_PROC Then
                            kv.AddElement(currentColumn.UniqueName, val)
                        Else
                            kv.AddElement(currentColumn.InternalName, val)
                        End If
                        i += 1
                    Next
                End If
            Else
                kv = ContentOrderTable.Instance.TableDefinition.PrimaryKey.ParseValue(CType(key, String))
            End If
        End If

        ' Nothing when the table has no primary key.
        Return kv

    End Function

#End Region

End Class
#Region "ContentOrderDefinition Class"

Public Class ContentOrderDefinition
  
  ''' <summary>
  ''' The column order here fixes the ColumnList indexes that the column accessors cast by.
  ''' </summary>
  Private Shared _DefinitionString As String = _
    "<XMLDefinition Generator=""Iron Speed Designer"" Version=""5.2"" Type=""GENERIC"">" & _
    "<ColumnDefinition>" & _
    "<Column InternalName=""0"" Priority=""1"" ColumnNum=""0""><columnName>OrderByID</columnName><columnUIName>Order By</columnUIName><columnType>Number</columnType><columnDBType>int</columnDBType><columnLengthSet>10.0</columnLengthSet><columnDefault></columnDefault><columnDBDefault></columnDBDefault><columnIndex>Y</columnIndex><columnUnique>Y</columnUnique><columnFunction>notrim</columnFunction><columnDBFormat></columnDBFormat><columnPK>Y</columnPK><columnPermanent>N</columnPermanent><columnComputed>N</columnComputed><columnIdentity>N</columnIdentity><columnReadOnly>N</columnReadOnly><columnRequired>Y</columnRequired><columnNotNull>Y</columnNotNull><columnVisibleWidth>%ISD_DEFAULT%</columnVisibleWidth><columnTableAliasName></columnTableAliasName></Column>" & _
    "<Column InternalName=""1"" Priority=""2"" ColumnNum=""1""><columnName>OrderByText</columnName><columnUIName>Order By Text</columnUIName><columnType>String</columnType><columnDBType>varchar</columnDBType><columnLengthSet>50</columnLengthSet><columnDefault></columnDefault><columnDBDefault></columnDBDefault><columnIndex>N</columnIndex><columnUnique>N</columnUnique><columnFunction></columnFunction><columnDBFormat></columnDBFormat><columnPK>N</columnPK><columnPermanent>N</columnPermanent><columnComputed>N</columnComputed><columnIdentity>N</columnIdentity><columnReadOnly>N</columnReadOnly><columnRequired>Y</columnRequired><columnNotNull>Y</columnNotNull><columnVisibleWidth>%ISD_DEFAULT%</columnVisibleWidth><columnTableAliasName></columnTableAliasName></Column>" & _
    "<Column InternalName=""2"" Priority=""3"" ColumnNum=""2""><columnName>OrderBySQL</columnName><columnUIName>Order By SQL</columnUIName><columnType>String</columnType><columnDBType>varchar</columnDBType><columnLengthSet>50</columnLengthSet><columnDefault></columnDefault><columnDBDefault></columnDBDefault><columnIndex>N</columnIndex><columnUnique>N</columnUnique><columnFunction></columnFunction><columnDBFormat></columnDBFormat><columnPK>N</columnPK><columnPermanent>N</columnPermanent><columnComputed>N</columnComputed><columnIdentity>N</columnIdentity><columnReadOnly>N</columnReadOnly><columnRequired>Y</columnRequired><columnNotNull>Y</columnNotNull><columnVisibleWidth>%ISD_DEFAULT%</columnVisibleWidth><columnTableAliasName></columnTableAliasName></Column>" & _
    "</ColumnDefinition>" & _
    "<TableName>ContentOrder</TableName>" & _
    "<Version></Version>" & _
    "<Owner>dbo</Owner>" & _
    "<TableCodeName>ContentOrder</TableCodeName>" & _
    "<TableAliasName>ContentOrder_</TableAliasName>" & _
    "<ConnectionName>DatabaseCMSPro1</ConnectionName>" & _
    "<canCreateRecords Source=""Database"">Y</canCreateRecords>" & _
    "<canEditRecords Source=""Database"">Y</canEditRecords>" & _
    "<canDeleteRecords Source=""Database"">Y</canDeleteRecords>" & _
    "<canViewRecords Source=""Database"">Y</canViewRecords>" & _
    "<ConcurrencyMethod>BinaryChecksum</ConcurrencyMethod>" & _
    "<AppShortName>CMSPro</AppShortName>" & _
    "<TableStoredProcPrefix>pCMSProContentOrder</TableStoredProcPrefix>" & _
    "</XMLDefinition>"
  
  ''' <summary>
  ''' Returns the same shared string on every call; each table instance parses it again in
  ''' Initialize.
  ''' </summary>
  Public Shared Function GetXMLString() As String
    Return _DefinitionString
  End Function
  
End Class

#End Region
 
End Namespace
