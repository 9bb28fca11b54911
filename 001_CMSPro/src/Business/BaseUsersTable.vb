#Region "Imports statements"

Option Strict On
Imports Microsoft.VisualBasic
Imports BaseClasses
Imports BaseClasses.Data
Imports System.Collections
Imports System.Collections.Generic
Imports System.Data.SqlTypes

Imports CMSPro.Business
Imports CMSPro.Data

#End Region

  
Namespace Business

#Region " BaseUsersTable Class "

    '''	<summary>
    ''' The generated superclass for the <see cref="UsersTable"></see> class.
    ''' </summary>
    ''' <remarks>
    ''' This class is not intended to be instantiated directly.  To obtain an instance of this class, 
    ''' use the methods of the <see cref="UsersTable"></see> class.
    ''' </remarks>
    ''' <seealso cref="UsersTable"></seealso>
    <Serializable()> _
    Public Class BaseUsersTable
        Inherits PrimaryKeyTable
        Implements IUserIdentityTable


#Region "Class Constants"
        
    ''' <summary>
    ''' Column layout comes from this XML definition, which Initialize parses. Every positional
    ''' column lookup below depends on its column order.
    ''' </summary>
    Private ReadOnly TableDefinitionString As String = UsersDefinition.GetXmlString
        
#End Region
        
    
#Region "Properties"
            
        '''	<summary>
        '''		Gets UserId column.
        '''	</summary>
        Public ReadOnly Property UserIdColumn() As BaseColumn Implements IUserIdentityTable.UserIdColumn
            Get 
                ' Index 0 must stay the user id column in the XML definition, because the identity
                ' interface and UserId0Column both read it by position.
                Return Me.TableDefinition.ColumnList.GetByNumber(0)
            End Get
        End Property
        
        Public Overloads Function GetRecordList(ByVal userId As String, ByVal filter As BaseFilter, ByVal orderBy As BaseClasses.Data.OrderBy, ByVal pageNumber As Integer, ByVal batchSize As Integer, Optional ByRef totalRows As Integer = 0) As System.Collections.ArrayList Implements IUserIdentityTable.GetRecordList 
            ' Only Nothing skips the user filter. An empty string is still combined with And, so
            ' it narrows the result rather than returning every row.
            If Not IsNothing(userId) Then
                filter = BaseFilter.CombineFilters(CompoundFilter.CompoundingOperators.And_Operator, filter, BaseFilter.CreateUserIdFilter(Me, userId))
            End If
            Return Me.GetRecordList(filter, orderBy, pageNumber, batchSize, totalRows)
        End Function
        
        '''	<summary>
        '''		Gets UserName column.
        '''	</summary>
        Public ReadOnly Property UserNameColumn() As BaseColumn Implements IUserIdentityTable.UserNameColumn
            Get 
                ' Index 1 is the sign-in name. It must agree with UserName0Column, which reads the
                ' same position.
                Return Me.TableDefinition.ColumnList.GetByNumber(1)
            End Get
        End Property
        
        '''	<summary>
        '''		Gets Password column.
        '''	</summary>
        Public ReadOnly Property UserPasswordColumn() As BaseColumn Implements IUserIdentityTable.UserPasswordColumn
            Get 
                ' Index 5 is the same column that passwordColumn casts to PasswordColumn.
                ' Reordering the definition would make sign-in compare against the wrong column.
                Return Me.TableDefinition.ColumnList.GetByNumber(5)
            End Get
        End Property
        
        '''	<summary>
        '''		Gets Email column.
        '''	</summary>
        '''	<remarks>If the table doesn't define a login email column, the property will return nothing.</remarks>
        Public ReadOnly Property UserEmailColumn() As BaseColumn Implements IUserIdentityTable.UserEmailColumn
            Get 
                ' This table offers no sign-in email column. Callers of the identity interface
                ' must handle Nothing here, even though an email column exists at index 2.
                Return Nothing
            End Get
        End Property
        
        Public Function GetUserRoleTable() As IUserRoleTable Implements IUserIdentityTable.GetUserRoleTable 
            Return UserRolesTable.Instance
        End Function
        
        Public Overloads Function GetRecordList(ByVal userName As String, ByVal userPassword As String, ByVal filter As BaseFilter, ByVal orderBy As BaseClasses.Data.OrderBy, ByVal pageNumber As Integer, ByVal batchSize As Integer, Optional ByRef totalRows As Integer = 0) As System.Collections.ArrayList  Implements IUserIdentityTable.GetRecordList
            ' OrElse adds the authentication filter when either value is given, so the filter can
            ' receive Nothing for the other one. With both Nothing the caller's filter alone
            ' decides the rows.
            If Not IsNothing(userName) OrElse Not IsNothing(userPassword) Then
                filter = BaseFilter.CombineFilters(CompoundFilter.CompoundingOperators.And_Operator, filter, BaseFilter.CreateUserAuthenticationFilter(Me, userName, userPassword))
            End If
            Return Me.GetRecordList(filter, orderBy, pageNumber, batchSize, totalRows)
        End Function
        
#End Region

#Region "Constructors"
    
    '''	<summary>
    '''     Constructs a new instance of the <c>BaseUsersTable</c> class.
    ''' </summary>
    Protected Sub New() 
        ' Initialize is Overridable and runs from this constructor, so an override runs before the
        ' derived class's own constructor body has run.
        MyBase.New()
        Initialize()
    End Sub
    
#End Region
    
#Region "Initialization for the Table Model"
    
    '''	<summary>
    '''     This method is called by the constructor to create the table model.
    ''' </summary>
    Protected Overridable Sub Initialize() 
        ' The parsed XML supplies both the column layout and the connection name. It must be
        ' parsed before anything below reads from it.
        Dim tableDef As New XmlTableDefinition(TableDefinitionString)
        ' A fresh TableDefinition is created before the XML fills it, so InitializeTableDefinition
        ' writes into an empty definition.
        me.TableDefinition = New TableDefinition()
        ' The qualified name has the form "CMSPro.Business.UsersTable, App_Code", naming the
        ' App_Code assembly that holds the class.
        Me.TableDefinition.TableClassName = Global.System.Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.UsersTable")
        tableDef.InitializeTableDefinition(Me.TableDefinition)
        
        ' Read from the XML before the adapter is built, so the adapter below receives the same
        ' connection name as the table.
        Me.ConnectionName = tableDef.GetConnectionName()
        
        Me.RecordClassName = Global.System.Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.UsersRecord")
        Me.ApplicationName = "App_Code"
        
        ' The adapter must exist and have its connection and application names set before its
        ' metadata is copied on the last line.
        Me.DataAdapter = New Data.UsersSqlTable()
        CType(Me.DataAdapter, Data.UsersSqlTable).ConnectionName = Me.ConnectionName
        CType(Me.DataAdapter, Data.UsersSqlTable).ApplicationName = Me.ApplicationName
        
        Me.TableDefinition.AdapterMetaData = me.DataAdapter.AdapterMetaData
        
        
    End Sub
    
#End Region
    
#Region "Convenience methods to get/set values of fields"
    
    '''	<summary>
    '''		Retrieves the value of the field named UserId.
    ''' </summary>
    Public ReadOnly Property UserId0Column() As NumberColumn
        Get
            ' CType throws InvalidCastException if the column at this position is not a
            ' NumberColumn. The typed accessors below carry the same rule for their own types.
            Return CType(Me.TableDefinition.ColumnList(0), NumberColumn)
        End Get
    End Property
        
    '''	<summary>
    '''		Retrieves the value of the field named UserId.
    '''	</summary>
    Public Shared ReadOnly Property UserId0() As NumberColumn
        
        Get
            ' The shared accessors go through the UsersTable singleton, so every caller sees the
            ' same column objects.
            return UsersTable.Instance.UserId0Column
        End Get
    End Property
        
    '''	<summary>
    '''		Retrieves the value of the field named UserName.
    ''' </summary>
    Public ReadOnly Property UserName0Column() As StringColumn
        Get
            Return CType(Me.TableDefinition.ColumnList(1), StringColumn)
        End Get
    End Property
        
    '''	<summary>
    '''		Retrieves the value of the field named UserName.
    '''	</summary>
    Public Shared ReadOnly Property UserName0() As StringColumn
        
        Get
            return UsersTable.Instance.UserName0Column
        End Get
    End Property
        
    '''	<summary>
    '''		Retrieves the value of the field named email.
    ''' </summary>
    Public ReadOnly Property emailColumn() As EmailColumn
        Get
            Return CType(Me.TableDefinition.ColumnList(2), EmailColumn)
        End Get
    End Property
        
    '''	<summary>
    '''		Retrieves the value of the field named email.
    '''	</summary>
    Public Shared ReadOnly Property email() As EmailColumn
        
        Get
            return UsersTable.Instance.emailColumn
        End Get
    End Property
        
    '''	<summary>
    '''		Retrieves the value of the field named FirstName.
    ''' </summary>
    Public ReadOnly Property FirstNameColumn() As StringColumn
        Get
            Return CType(Me.TableDefinition.ColumnList(3), StringColumn)
        End Get
    End Property
        
    '''	<summary>
    '''		Retrieves the value of the field named FirstName.
    '''	</summary>
    Public Shared ReadOnly Property FirstName() As StringColumn
        
        Get
            return UsersTable.Instance.FirstNameColumn
        End Get
    End Property
        
    '''	<summary>
    '''		Retrieves the value of the field named LastName.
    ''' </summary>
    Public ReadOnly Property LastNameColumn() As StringColumn
        Get
            Return CType(Me.TableDefinition.ColumnList(4), StringColumn)
        End Get
    End Property
        
    '''	<summary>
    '''		Retrieves the value of the field named LastName.
    '''	</summary>
    Public Shared ReadOnly Property LastName() As StringColumn
        
        Get
            return UsersTable.Instance.LastNameColumn
        End Get
    End Property
        
    '''	<summary>
    '''		Retrieves the value of the field named password.
    ''' </summary>
    Public ReadOnly Property passwordColumn() As PasswordColumn
        Get
            Return CType(Me.TableDefinition.ColumnList(5), PasswordColumn)
        End Get
    End Property
        
    '''	<summary>
    '''		Retrieves the value of the field named password.
    '''	</summary>
    Public Shared ReadOnly Property password() As PasswordColumn
        
        Get
            return UsersTable.Instance.passwordColumn
        End Get
    End Property
        
    '''	<summary>
    '''		Retrieves the value of the field named fullname.
    ''' </summary>
    Public ReadOnly Property fullnameColumn() As StringColumn
        Get
            Return CType(Me.TableDefinition.ColumnList(6), StringColumn)
        End Get
    End Property
        
    '''	<summary>
    '''		Retrieves the value of the field named fullname.
    '''	</summary>
    Public Shared ReadOnly Property fullname() As StringColumn
        
        Get
            return UsersTable.Instance.fullnameColumn
        End Get
    End Property
        
#End Region

#Region "Get Records"

    '''	<summary>
    '''		Gets an array of UsersRecord records using a where clause (refer to UsersTable.Where for details).
    '''	</summary>
    '''	<param name="where"> The where clause to filter records.</param>
    Public Shared Function GetRecords(ByVal [where] As String) As UsersRecord()
        ' This asks for the first page with the largest batch size, which is as close to "all
        ' matching rows" as the paging API allows.
        Return UsersTable.GetRecords([where], Nothing, BaseTable.MIN_PAGE_NUMBER, BaseTable.MAX_BATCH_SIZE)
    End Function

    
    '''	<summary>
    '''		Gets an array of UsersRecord records using a where clause (refer to UsersTable.Where for details)
    '''		and an order-by clause (refer to UsersTable.OrderBy for details).
    '''	</summary>
    '''	<param name="where"> The WHERE clause to filter records.</param>
    '''	<param name="orderBy"> The ORDER BY clause to sort records.</param>
    Public Shared Function GetRecords(ByVal [where] As String, ByVal orderBy As BaseClasses.Data.OrderBy) As UsersRecord()
        Return UsersTable.GetRecords([where], orderBy, BaseTable.MIN_PAGE_NUMBER, BaseTable.MAX_BATCH_SIZE)
    End Function    
    

    '''	<summary>
    '''		Gets an array of UsersRecord records using a where clause (refer to UsersTable.Where for details),
    '''		an order-by clause (refer to UsersTable.OrderBy for details), and record index and page size values
    '''		for pagination.
    '''	</summary>
    '''	<param name="where"> The WHERE clause to filter records.</param>
    '''	<param name="orderBy"> The ORDER BY clause to sort records.</param>
    Public Shared Function GetRecords(ByVal [where] As String, ByVal orderBy As BaseClasses.Data.OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As UsersRecord()
        
        Dim filter As BaseFilter = Nothing
        ' A where clause that is Nothing, empty or only spaces gives no filter, so every row is
        ' returned.
        If [where] IsNot Nothing AndAlso [where].Trim() <> "" Then
            filter = New SqlFilter([where])
        End If
        
        Dim recList As ArrayList = UsersTable.Instance.GetRecordList(filter, orderBy, pageIndex, pageSize)
        
        ' Every list element must be a UsersRecord or ToArray throws. An empty list gives an empty
        ' array, never Nothing.
        Return CType(recList.ToArray(GetType(UsersRecord)), UsersRecord())
    
    End Function
    

    '''	<summary>
    '''		Gets an array of UsersRecord records using a where clause.
    '''	</summary>
    Public Shared Function GetRecords(Byval where As WhereClause, Byval orderBy as OrderBy, Byval pageIndex as Integer, Byval PageSize as Integer) As UsersRecord()
        
        ' where must not be Nothing, because GetFilter is called on it with no check, unlike
        ' Export(WhereClause).
        Dim recList As ArrayList = UsersTable.Instance.GetRecordList(where.GetFilter(), orderBy, pageIndex, pageSize)
        
        Return CType(recList.ToArray(GetType(UsersRecord)), UsersRecord())
    
    End Function
    
#End Region

#Region "Get Record Count"

    '''	<summary>
    '''		Gets the count of records using a where clause (refer to UsersTable.Where for details).
    '''	</summary>
    '''	<param name="where"> The where clause to filter records.</param>
    Public Shared Function GetRecordCount(ByVal [where] As String) As Integer
        Dim filter As BaseFilter = Nothing
        If [where] IsNot Nothing AndAlso [where].Trim() <> "" Then
            filter = New SqlFilter([where])
        End If
        ' If the count falls outside the Integer range, the conversion throws OverflowException.
        Return CType(UsersTable.Instance.GetRecordListCount(filter, Nothing), Integer)
    End Function

    '''	<summary>
    '''		Gets the count of records using a where clause.
    '''	</summary>
    Public Shared Function GetRecordCount(ByVal where As WhereClause) As Integer
        ' A Nothing where clause throws here, because GetFilter is called with no check.
        Return CType(UsersTable.Instance.GetRecordListCount(where.GetFilter(), Nothing), Integer)
    End Function
    
#End Region

#Region "Get One Record"

    '''	<summary>
    '''		Gets a single UsersRecord record using a where clause (refer to UsersTable.Where for details).
    '''	</summary>
    '''	<param name="where"> The where clause to filter records.</param>
    Public Shared Function GetRecord(ByVal [where] As String) As UsersRecord
        
        Dim orderBy As BaseClasses.Data.OrderBy = Nothing
        Return UsersTable.GetRecord([where], orderBy)
    
    End Function
    
    '''	<summary>
    '''		Gets a single UsersRecord record using a where clause (refer to UsersTable.Where for details)
    '''		and an order-by clause (refer to UsersTable.OrderBy for details).
    '''	</summary>
    '''	<param name="where"> The where clause to filter records.</param>
    '''	<param name="orderBy"> The ORDER BY clause to sort records.</param>
    Public Shared Function GetRecord(ByVal [where] As String, ByVal orderBy As BaseClasses.Data.OrderBy) As UsersRecord
        
        Dim filter As BaseFilter = Nothing
        If [where] IsNot Nothing AndAlso [where].Trim() <> "" Then
            filter = New SqlFilter([where])
        End If
        
        ' The smallest batch from the first page is fetched, so with several matches only the
        ' first one by orderBy is returned.
        Dim recList As ArrayList = UsersTable.Instance.GetRecordList(filter, orderBy, BaseTable.MIN_PAGE_NUMBER, BaseTable.MIN_BATCH_SIZE)
        
        Dim rec As UsersRecord = Nothing
        ' No match returns Nothing, not an exception.
        If recList.Count > 0 Then
            rec = CType(recList(0), UsersRecord)
        End If
        
        Return rec
                        
    End Function

#End Region
    
#Region "Get Values"
    
    '''	<summary>
    '''		Gets column values using a where clause (refer to UsersTable.Where for details)
    '''		and an order-by clause (refer to UsersTable.OrderBy for details).
    ''' </summary>
    '''	<param name="maxItems">The maximum number of items to return similar to SQL's "LIMIT/TOP" keyword</param>
    '''	<param name="where"> The where clause to filter records.</param>
    '''	<param name="orderBy"> The ORDER BY clause to sort records.</param>
    Public Shared Function [GetValues](ByVal col As BaseColumn, ByVal [where] As WhereClause, ByVal orderBy As OrderBy, ByVal maxItems As Integer) As String()
        
        Dim selectColumns As New SqlBuilderColumnSelection(False, True)
        selectColumns.AddColumn(col)
        
        ' maxItems serves as the batch size of the first page, which caps the number of values
        ' returned. where must not be Nothing.
        Return UsersTable.Instance.GetColumnValues(selectColumns, [where].GetFilter(), orderBy, BaseTable.MIN_PAGE_NUMBER, maxItems)
                    
    End Function
    
    
#End Region

#Region "Get Table DataTable"

    '''	<summary>
    '''		Gets a DataTable of UsersRecord records using a where clause (refer to UsersTable.Where for details),
    '''	</summary>
    '''	<param name="where"> The WHERE clause to filter records.</param>
    Public Shared Function GetDataTable(ByVal [where] As String) As DataTable
        Dim recs As UsersRecord() = UsersTable.GetRecords([where])
        ' Array covariance lets UsersRecord() pass as BaseRecord() without copying the array.
        Return UsersTable.Instance.CreateDataTable(CType(recs, BaseRecord()), Nothing)
    End Function

    '''	<summary>
    '''		Gets a DataTable of UsersRecord records using a where clause (refer to UsersTable.Where for details),
    '''		and an order-by clause (refer to UsersTable.OrderBy for details).
    '''	</summary>
    '''	<param name="where"> The WHERE clause to filter records.</param>
    '''	<param name="orderBy"> The ORDER BY clause to sort records.</param>
    Public Shared Function GetDataTable(ByVal [where] As String, ByVal orderBy As BaseClasses.Data.OrderBy) As DataTable
        
        Dim recs As UsersRecord() = UsersTable.GetRecords([where], orderBy)
        Return UsersTable.Instance.CreateDataTable(CType(recs, BaseRecord()), Nothing)
    
    End Function
    
    '''	<summary>
    '''		Gets a DataTable of UsersRecord records using a where clause (refer to UsersTable.Where for details),
    '''		an order-by clause (refer to UsersTable.OrderBy for details), and record index and page size values
    '''		for pagination.
    '''	</summary>
    '''	<param name="where"> The WHERE clause to filter records.</param>
    '''	<param name="orderBy"> The ORDER BY clause to sort records.</param>
    '''	<param name="pageSize">The pagination size, or the number of records on each page.</param>
    '''	<param name="pageIndex">The pagination page index, or the <c>pageSize</c> block of records to return.</param>
    Public Shared Function GetDataTable(ByVal [where] As String, ByVal orderBy As BaseClasses.Data.OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As DataTable
        
        Dim recs As UsersRecord() = UsersTable.GetRecords([where], orderBy, pageIndex, pageSize)
        Return UsersTable.Instance.CreateDataTable(CType(recs, BaseRecord()), Nothing)
    
    End Function

#End Region

#Region "Delete Records"

    '''	<summary>
    '''		Deletes the records of the Users table that match a where clause.
    '''	</summary>
    '''	<param name="where"> The WHERE clause to filter records.</param>
    Public Shared Sub DeleteRecords(ByVal [where] As String)
        
        ' For a String, "= Nothing" is also true for an empty string. With OrElse, Trim is never
        ' called on Nothing. A blank clause returns without deleting, so this method can never
        ' delete every row.
        If [where] = Nothing OrElse [where].Trim() = "" Then
            Exit Sub
        End If

        ' The raw clause is passed through as SQL, so callers must only pass clause text they
        ' build themselves.
        Dim filter As New SqlFilter([where])
        UsersTable.Instance.DeleteRecordList(filter)

    End Sub
    
#End Region

#Region "Export Records"

    '''	<summary>
    '''		Exports 'Users' data.
    '''	</summary>
    ''' <param name="where">The where clause to filter records.</param>
    Public Shared Function Export(ByVal [where] As String) As String
        Dim filter As BaseFilter = Nothing
        ' Unlike DeleteRecords, a blank clause here exports every row.
        If [where] IsNot Nothing AndAlso [where].Trim() <> "" Then
            filter = New SqlFilter([where])
        End If
        Return UsersTable.Instance.ExportRecordData(filter)
    End Function

    '''	<summary>
    '''		Exports 'Users' data.
    '''	</summary>
    '''	<param name="where">The where object used to filter records.</param>
    Public Shared Function Export(ByVal [where] As WhereClause) As String
        
        Dim filter As BaseFilter = Nothing
        ' A Nothing where object exports every row instead of throwing.
        If [where] IsNot Nothing Then
            filter = [where].GetFilter()
        End If
            
        Return UsersTable.Instance.ExportRecordData(filter)
    
    End Function

#End Region

#Region "Get Statistic Records"
    
    '''	<summary>
    '''		Gets the sum of a given column using a where clause (refer to UsersTable.Where for details)
    '''		and an order-by clause (refer to UsersTable.OrderBy for details).
    ''' </summary>
    '''	<param name="col">The column to use</param>
    '''	<param name="where"> The where clause to filter records.</param>
    '''	<param name="orderBy"> The ORDER BY clause to sort records.</param>
    Public Shared Function [GetSum](ByVal col As BaseColumn, ByVal [where] As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String
        
        Dim selectColumns As New SqlBuilderColumnSelection(False, False)
        ' Sum and Count differ only in the operation added here. Both pass pageIndex and pageSize
        ' through unchanged.
        selectColumns.AddColumn(col, SqlBuilderColumnOperation.OperationType.Sum)
        
        ' where must not be Nothing. The statistic comes back as a string, not a number.
        Dim result As String = UsersTable.Instance.GetColumnStatistics(selectColumns, [where].GetFilter(), orderBy, pageIndex, pageSize)
        Return result
    
    End Function
    
    '''	<summary>
    '''		Gets the count of a given column using a where clause (refer to UsersTable.Where for details)
    '''		and an order-by clause (refer to UsersTable.OrderBy for details).
    ''' </summary>
    '''	<param name="col">The column to use</param>
    '''	<param name="where"> The where clause to filter records.</param>
    '''	<param name="orderBy"> The ORDER BY clause to sort records.</param>
    Public Shared Function [GetCount](ByVal col As BaseColumn, ByVal [where] As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String
        
        Dim selectColumns As New SqlBuilderColumnSelection(False, False)
        selectColumns.AddColumn(col, SqlBuilderColumnOperation.OperationType.Count)
        
        Dim result As String = UsersTable.Instance.GetColumnStatistics(selectColumns, [where].GetFilter(), orderBy, pageIndex, pageSize)
        Return result
    
    End Function
    
    
#End Region
        
#Region "Convenience Retrieval Methods"

    '''	<summary>
    '''		Gets the complete table definition.
    '''	</summary>
    Public Shared Function GetColumns() As BaseColumn()
        Return UsersTable.Instance.TableDefinition.Columns
    End Function

    '''	<summary>
    '''		Gets the complete list of columns for this table.
    '''	</summary>
    Public Shared Function GetColumnList() As ColumnList
        Return UsersTable.Instance.TableDefinition.ColumnList
    End Function
    
    '''	<summary>
    '''		Creates a new record and returns its instance.
    '''	</summary>
    Public Shared Function CreateNewRecord() As IRecord
        Return UsersTable.Instance.CreateRecord()
    End Function
    '''	<summary>
    '''		Creates a new record and returns its instance having the passed identifier.
    '''	</summary>
    Public Shared Function CreateNewRecord(ByVal tempId as String) As IRecord
        Return UsersTable.Instance.CreateRecord(tempId)
    End Function

    '''	<summary>
    '''		Checks to see if a given column of the Users table is a read only column.
    '''	</summary>
    '''	<param name="columnName">The unique column name defined in the table.  UsersTable.<i>column</i>.UniqueName.</param>
    Public Shared Function isReadOnlyColumn(ByVal columnName As String) As Boolean
        
        Dim tableColumn As BaseColumn = GetColumn(columnName)
        
        ' A name that matches no column is reported as read-only, so unknown columns are never
        ' treated as writable.
        If Not IsNothing(tableColumn) Then
            Return tableColumn.IsValuesReadOnly
        End If
        Return True
    
    End Function

    
    '''	<summary>
    '''		Gets a BaseColumn object for the given column of the Users table.
    '''	</summary>
    '''	<param name="uniqueColumnName">The unique column name defined in the table.  UsersTable.<i>column</i>.UniqueName.</param>
    Public Shared Function GetColumn(ByVal uniqueColumnName As String) As BaseColumn
        Dim column As BaseColumn = UsersTable.Instance.TableDefinition.ColumnList.GetByUniqueName(uniqueColumnName)
        Return column
    End Function

#End Region

#Region "Convenience Retrieval Methods (shortcuts to return singleton instance)"
    
    '''	<summary>
    '''		Gets the singleton instance of the UsersTable table associated with the default data provider
    '''		without a data context using this method: 
    '''		<code>	Dim users As UsersRecord = Business.Users.GetRecord(UsersTable.UserId, True)</code>
    '''	</summary>
    Public Shared Function GetRecord(ByVal id As String, ByVal bMutable As Boolean) As UsersRecord
        
        ' bMutable is passed straight to GetRecordData. It decides whether the returned record can
        ' be changed and saved.
        Return CType(UsersTable.Instance.GetRecordData(id, bMutable), UsersRecord)
            
    End Function
    
    '''	<summary>
    '''		Gets the singleton instance of the UsersTable table associated with the default data provider
    '''		without a data context using this method: 
    '''		<code>	Dim users As UsersRecord = Business.Users.GetRecord(UsersTable.GetKey(App.GetKeyValue(key)), True)</code>
    '''	</summary>
    Public Shared Function GetRecord(ByVal id As KeyValue, ByVal bMutable As Boolean) As UsersRecord
        
        Return CType(UsersTable.Instance.GetRecordData(id, bMutable), UsersRecord)
            
    End Function
    
#End Region

#Region "Convenience Creation Methods"
    
    
  '''	<summary>
    '''		Creates a new record and assigns it an ID (the primary key). The record is not saved 
    ''' to the database until you call save.
    ''' </summary>
    Public Overloads Function NewRecord( UserName0Value As String, emailValue As String, FirstNameValue As String, LastNameValue As String, passwordValue As String, fullnameValue As String) As KeyValue
        
        ' UserId is not set here. Every other column is set from a string, including email and
        ' password.
        Dim newRec As IPrimaryKeyRecord = CType(Me.CreateRecord(), IPrimaryKeyRecord)
        
        
        newRec.SetString(UserName0Value, Me.UserName0Column)
        newRec.SetString(emailValue, Me.emailColumn)
        newRec.SetString(FirstNameValue, Me.FirstNameColumn)
        newRec.SetString(LastNameValue, Me.LastNameColumn)
        newRec.SetString(passwordValue, Me.passwordColumn)
        newRec.SetString(fullnameValue, Me.fullnameColumn)
        
        ' GetId is read only after Create has run.
        newRec.Create()
        Return newRec.GetId()
        
    End Function
    
  
#End Region

#Region "Convenience Deletion Methods"
  

    '''	<summary>
    '''		Creates an instance of this class using the given key and immediately deletes the record from the 
    '''		table.
    ''' </summary>
    Public Shared Sub DeleteRecord(ByVal kv As KeyValue)

        UsersTable.Instance.DeleteOneRecord(kv)
        
    End Sub
    
    '''	<summary>
    '''		Checks if a record with a given primary key exists.
    '''	</summary>
    Public Shared Function DoesRecordExist(ByVal kv As KeyValue) As Boolean
        ' The result depends only on whether the lookup throws. A database error is passed on; any
        ' other exception gives False. A lookup that returns without throwing gives True.
        Dim returnValue As Boolean = True
        
        Try
            UsersTable.GetRecord(kv, false)
        Catch ex As System.Data.Common.DbException
            Throw
        Catch ex As Exception
            returnValue = False
        End Try
        
        Return returnValue
    End Function

#End Region

#Region "Convenience method to get a KeyValue object"
    
    '''	<summary>
    '''		Gets a list of columns that make up the primary key.
    '''	</summary>
    Public Shared Function GetPrimaryKeyColumns() As ColumnList
        ' Returns Nothing when the table definition has no primary key.
        If Not IsNothing(UsersTable.Instance.TableDefinition.PrimaryKey) Then
            Return CType(UsersTable.Instance.TableDefinition.PrimaryKey, BaseKey).Columns
        End If
        Return Nothing
    End Function
    
    '''	<summary>
    '''		Creates a KeyValue instance from a string type.
    '''	</summary>
    Public Shared Function GetKeyValue(ByVal key As Object) As KeyValue
        
        Dim returnValue As KeyValue = Nothing
        
        'If the table does not have a primary key, return nothing.
        If IsNothing(UsersTable.Instance.TableDefinition.PrimaryKey) Then
            Return returnValue
        Else
        
            Dim compositeKey As Boolean = False
            ' Composite keys arrive as arrays of strings, one per key column. Single keys arrive
            ' as one string.
            compositeKey = CType(UsersTable.Instance.TableDefinition.PrimaryKey, BaseKey).IsCompositeKey
        
            'If the key is composite then it is stored in an array within the cache key for pages.  If not
            'composite then only a string is stored.
            If compositeKey AndAlso key.GetType().IsArray Then
        
                returnValue = new KeyValue()
                
                Dim strValue As String = ""
                Dim keyArr As Array = CType(key, Array)
                If Not IsNothing(keyArr) Then
                    
                    Dim items As Integer = keyArr.Length
                    
                    Dim compKey As BaseKey = Nothing
                    compKey = CType(UsersTable.Instance.TableDefinition.PrimaryKey, BaseKey)
                    
                    Dim i As Integer = 0
                    
                    Dim compositeColumn As BaseColumn
                    For Each compositeColumn In compKey.Columns
                        Dim encValue As String
                        ' Array elements are matched to key columns by position. A shorter array
                        ' throws IndexOutOfRangeException, and extra elements are ignored.
                        encValue = CType(keyArr.GetValue(i), String)
                        
                        ' Versioned tables key by UniqueName, all others by InternalName. Changing
                        ' the table type changes the element names the KeyValue carries.
                        If UsersTable.Instance.TableDefinition.TableType = TableDefinition.TableTypes.Versioned Then
                            returnValue.AddElement(compositeColumn.UniqueName, encValue)
                        Else
                            returnValue.AddElement(compositeColumn.InternalName, encValue)
                        End If
                        i = i + 1
                    Next
                    
                End If
            Else
                ' The key must convert to String. An array given for a non-composite key makes
                ' this CType throw InvalidCastException.
                returnValue = UsersTable.Instance.TableDefinition.PrimaryKey.ParseValue(CType(key, String))
            End If
           
        End If
        Return returnValue
    
    End Function

#End Region

End Class

#End Region
    
End Namespace
