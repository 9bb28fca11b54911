Imports System
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider

Namespace Business

''' <summary>
''' The generated superclass for the <see cref="RolesTable"></see> class.
''' </summary>
''' <remarks>
''' This class is not intended to be instantiated directly.  To obtain an instance of this class, 
''' use the methods of the <see cref="RolesTable"></see> class.
''' </remarks>
''' <seealso cref="RolesTable"></seealso>

<Serializable()> _
Public Class BaseRolesTable
	Inherits PrimaryKeyTable
		

#Region "Convenience methods to get/set values of fields"
    ''' <summary>
    ''' Instance field initializers run before the constructor body, so this string is set by the
    ''' time New calls Initialize.
    ''' </summary>
    Private ReadOnly TableDefinitionString As String = CMSPro.Business.RolesDefinition.GetXMLString

    Protected Sub New()
        Initialize()
    End Sub
	
	''' <summary>
	''' The order matters here. The table definition and its class name exist before the XML fills
	''' them in. The connection name is read from the definition before the adapter copies it.
	''' AdapterMetaData is taken last, after the adapter is configured.
	''' </summary>
	Protected Overridable Sub Initialize()
		Dim def As XmlTableDefinition = New XmlTableDefinition(TableDefinitionString)
		TableDefinition = New TableDefinition
        TableDefinition.TableClassName = System.Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.RolesTable")
		def.InitializeTableDefinition(TableDefinition)
		ConnectionName = def.GetConnectionName
		RecordClassName = System.Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.RolesRecord")
		ApplicationName = "App_Code"
		DataAdapter = New CMSPro.Data.RolesSqlTable
		CType(DataAdapter, CMSPro.Data.RolesSqlTable).ConnectionName = ConnectionName
		CType(DataAdapter, CMSPro.Data.RolesSqlTable).ApplicationName = ApplicationName
		TableDefinition.AdapterMetaData = DataAdapter.AdapterMetaData		
	End Sub
	
	''' <summary>
	''' This is a convenience method that provides direct access to the value of the record that is 
	''' currently being pointed to by the Data Adapter, for the RoleID field.
	''' </summary>
	''' <returns>An instance of the <see cref="BaseClasses.Data.NumberColumn"/> class.</returns>
	''' <seealso cref="BaseClasses.Data.NumberColumn"/>
	Public ReadOnly Property RoleIDColumn() As BaseClasses.Data.NumberColumn
		Get
			' The index is positional, so RoleID must stay the first column in the XML definition
			' and Role the second. If that order changes, these casts fail or return the wrong
			' column.
			Return CType(TableDefinition.ColumnList(0), BaseClasses.Data.NumberColumn)
		End Get
	End Property
	
	''' <summary>
	''' This is a convenience property that provides direct access to the value of the record that is 
	''' currently being pointed to by the Data Adapter, for the RoleID field.
	''' </summary>
	''' <remarks></remarks>
	''' <seealso cref="BaseClasses.Data.NumberColumn"/>

	Public Shared ReadOnly Property RoleID() As BaseClasses.Data.NumberColumn
		Get
			' Shared access always goes through the single RolesTable instance.
			Return RolesTable.Instance.RoleIDColumn
		End Get
	End Property
	
	''' <summary>
	''' This is a convenience method that provides direct access to the value of the record that is 
	''' currently being pointed to by the Data Adapter, for the Role field.
	''' </summary>
	''' <returns>An instance of the <see cref="BaseClasses.Data.StringColumn"/> class.</returns>
	''' <seealso cref="BaseClasses.Data.StringColumn"/>
	Public ReadOnly Property RoleColumn() As BaseClasses.Data.StringColumn
		Get
			Return CType(TableDefinition.ColumnList(1), BaseClasses.Data.StringColumn)
		End Get
	End Property
	
	''' <summary>
	''' This is a convenience property that provides direct access to the value of the record that is 
	''' currently being pointed to by the Data Adapter, for the Role field.
	''' </summary>
	''' <remarks></remarks>
	''' <seealso cref="BaseClasses.Data.StringColumn"/>

	Public Shared ReadOnly Property Role() As BaseClasses.Data.StringColumn
		Get
			Return RolesTable.Instance.RoleColumn
		End Get
	End Property
	
#End Region

	
#Region "Convenience methods to create a SqlFilter object containing the WHERE clause"
    Public Shared Function GetRecords(ByVal [where] As String) As RolesRecord()

        ' Reads the first page at the largest batch size, so results beyond MAX_BATCH_SIZE rows
        ' are not returned.
        Return GetRecords([where], Nothing, BaseTable.MIN_PAGE_NUMBER, BaseTable.MAX_BATCH_SIZE)
    End Function
	
    Public Shared Function GetRecords(ByVal [where] As String, ByVal orderBy As BaseClasses.Data.OrderBy) As RolesRecord()

        Return GetRecords([where], orderBy, BaseTable.MIN_PAGE_NUMBER, BaseTable.MAX_BATCH_SIZE)
    End Function

    Public Shared Function GetRecords(ByVal [where] As String, ByVal orderBy As BaseClasses.Data.OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As RolesRecord()

        Dim sqlFilter As SqlFilter = Nothing
        ' A Nothing, empty or whitespace-only condition leaves the filter as Nothing, so every row
        ' is read, one page at a time.
        If Not [where] Is Nothing AndAlso Not [where].Trim = "" Then
            sqlFilter = New SqlFilter([where])
        End If

        Dim recList As ArrayList = RolesTable.Instance.GetRecordList(sqlFilter, orderBy, pageIndex, pageSize)
        Return CType(recList.ToArray(GetType(RolesRecord)), RolesRecord())

    End Function
	
    ''' <summary>
    ''' where must not be Nothing; GetFilter is called on it without a check.
    ''' </summary>
    Public Shared Function GetRecords(ByVal where As BaseClasses.Data.WhereClause, ByVal orderBy As BaseClasses.Data.OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As RolesRecord()

        Dim recList As ArrayList = RolesTable.Instance.GetRecordList(where.GetFilter, orderBy, pageIndex, pageSize)
        Return CType(recList.ToArray(GetType(RolesRecord)), RolesRecord())

    End Function


    Public Shared Function GetRecordCount([where] As String) As Integer

        Dim sqlFilter As SqlFilter = Nothing
        If Not [where] Is Nothing AndAlso Not [where].Trim = "" Then sqlFilter = New SqlFilter([where])

        Return RolesTable.Instance.GetRecordListCount(sqlFilter, Nothing)

    End Function

    Public Shared Function GetRecordCount(where As BaseClasses.Data.WhereClause) As Integer

        Return RolesTable.Instance.GetRecordListCount(where.GetFilter(), Nothing)

    End Function


    Public Shared Function GetRecord([where] As String) As RolesRecord

        Dim orderBy As BaseClasses.Data.OrderBy = Nothing
        Return GetRecord([where], orderBy)
    End Function

    Public Shared Function GetRecord([where] As String, ByVal orderBy As BaseClasses.Data.OrderBy) As RolesRecord

        Dim sqlFilter As SqlFilter = Nothing
        If Not [where] Is Nothing AndAlso Not [where].Trim = "" Then
            sqlFilter = New SqlFilter([where])
        End If

        ' Asks for one page of the smallest batch size and keeps only its first row. Returns
        ' Nothing when no row matches.
        Dim recList As ArrayList = RolesTable.Instance.GetRecordList(sqlFilter, orderBy, BaseTable.MIN_PAGE_NUMBER, BaseTable.MIN_BATCH_SIZE)
        Dim rec As RolesRecord = Nothing
        If recList.Count > 0 Then
            rec = CType(recList(0), RolesRecord)
        End If

        Return rec
    End Function
	
    Public Shared Function GetValues(ByVal col As BaseClasses.Data.BaseColumn, ByVal where As BaseClasses.Data.WhereClause, ByVal orderBy As BaseClasses.Data.OrderBy, ByVal maxItems As Integer) As String()
        Dim sel As SqlBuilderColumnSelection = new SqlBuilderColumnSelection(false, true)
        sel.AddColumn(col)

        Return RolesTable.Instance.GetColumnValues(sel, where.GetFilter, orderBy, BaseTable.MIN_PAGE_NUMBER, maxItems)
    End Function

	
    Public Shared Function GetDataTable([where] As String) As System.Data.DataTable

        Dim recs As RolesRecord() = GetRecords([where])
        Return RolesTable.Instance.CreateDataTable(recs, Nothing)

    End Function

    Public Shared Function GetDataTable([where] As String, ByVal orderBy As BaseClasses.Data.OrderBy) As System.Data.DataTable

        Dim recs As RolesRecord() = GetRecords([where], orderBy)
        Return RolesTable.Instance.CreateDataTable(recs, Nothing)

    End Function

    Public Shared Function GetDataTable([where] As String, ByVal orderBy As BaseClasses.Data.OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As System.Data.DataTable

        Dim recs As RolesRecord() = GetRecords([where], orderBy, pageIndex, pageSize)
        Return RolesTable.Instance.CreateDataTable(recs, Nothing)

    End Function
	
    Public Shared Sub DeleteRecords([where] As String)

        ' Refuses a Nothing, empty or whitespace-only condition and returns without deleting
        ' anything. In Visual Basic a String compared with Nothing also equals "", so one test
        ' covers both. Unlike the read methods, an empty condition here never turns into a delete
        ' of every row.
        If [where] = Nothing OrElse [where].Trim = "" Then Return
        Dim sqlFilter As SqlFilter = New SqlFilter([where])
        RolesTable.Instance.DeleteRecordList(sqlFilter)

    End Sub
#End Region


#Region "Convenience methods to export records and get statistics"
    Public Shared Function Export([where] As String) As String

        Dim sqlFilter As SqlFilter = Nothing
        If Not [where] Is Nothing AndAlso Not [where].Trim = "" Then sqlFilter = New SqlFilter([where])

        Return RolesTable.Instance.ExportRecordData(sqlFilter)

    End Function

    ''' <summary>
    ''' A Nothing WhereClause is passed on as a Nothing filter, just as an empty string is in the
    ''' other overload.
    ''' </summary>
    Public Shared Function Export([where] As BaseClasses.Data.WhereClause) As String

        Dim whereFilter As BaseClasses.Data.BaseFilter = Nothing
        If Not [where] Is Nothing Then whereFilter = [where].GetFilter

        Return RolesTable.Instance.ExportRecordData(whereFilter)

    End Function
	
	'****************************** Statistics Methods ******************************************
	Public Shared Function GetSum(ByVal col As BaseClasses.Data.BaseColumn, ByVal where As BaseClasses.Data.WhereClause, ByVal orderBy As BaseClasses.Data.OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String
		' The statistic comes back as a String, not a number.
		Dim sel As SqlBuilderColumnSelection = new SqlBuilderColumnSelection(false, false)
		sel.AddColumn(col, SqlBuilderColumnOperation.OperationType.SUM)

		Return RolesTable.Instance.GetColumnStatistics(sel, where.GetFilter, orderBy, pageIndex, pageSize)
	End Function
	
	Public Shared Function GetCount(ByVal col As BaseClasses.Data.BaseColumn, ByVal where As BaseClasses.Data.WhereClause, ByVal orderBy As BaseClasses.Data.OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String
		Dim sel As SqlBuilderColumnSelection = new SqlBuilderColumnSelection(false, false)
		sel.AddColumn(col, SqlBuilderColumnOperation.OperationType.COUNT)

		Return RolesTable.Instance.GetColumnStatistics(sel, where.GetFilter, orderBy, pageIndex, pageSize)
	End Function
	
#End Region

#Region "Convenience methods to get field names"

    Public Shared Function GetColumns() As BaseClasses.Data.BaseColumn()
        Return RolesTable.Instance.TableDefinition.Columns
    End Function

    Public Shared Function GetColumnList() As BaseClasses.Data.ColumnList
        Return RolesTable.Instance.TableDefinition.ColumnList
    End Function

#End Region

#Region "Convenience methods to create a new record"
    Public Shared Function CreateNewRecord() As BaseClasses.IRecord

        Return CType(RolesTable.Instance.CreateRecord(), BaseClasses.IRecord)

    End Function

    Public Shared Function CreateNewRecord(tempId as String) As BaseClasses.IRecord

        Return CType(RolesTable.Instance.CreateRecord(tempId), BaseClasses.IRecord)

    End Function
#End Region

    ''' <summary>
    ''' Returns true if the column name passed is a readonly column
    ''' </summary>
    ''' <param name="columnName">Unique or internal name of the column</param>
    ''' <returns>True if the column name passed is a readonly column</returns>
    ''' <remarks></remarks>
    Public Shared Function isReadOnlyColumn(columnName As String) As Boolean

        Dim col as BaseClasses.Data.BaseColumn
        col = GetColumn(columnName)
        ' A name that matches no column is reported as read-only.
        If Not IsNothing( col ) Then
            return col.IsValuesReadOnly
        Else
            return true
        End If

    End Function

    ''' <summary>
    ''' Returns a column given a unique column name
    ''' </summary>
    ''' <param name="uniqueColumnName">Unique name of the column</param>
    ''' <returns>BaseColumn object that maps to the given column</returns>
    ''' <remarks>Use the unique column name options when specifying column name in code.
    ''' Unique column name is calculated by using one of the options specified in the ColumnNameList
    ''' enumeration property.</remarks>
    Public Shared Function GetColumn( uniqueColumnName As String) As BaseClasses.Data.BaseColumn

        Dim col as BaseClasses.Data.BaseColumn = RolesTable.Instance.TableDefinition.ColumnList.GetByUniqueName(uniqueColumnName)
        Return col

    End Function

	
#Region "Convenience methods to get a record"

    Public Shared Function GetRecord(ByVal id as String, ByVal bMutable as Boolean) As RolesRecord

        Return CType(RolesTable.Instance.GetRecordData(id, bMutable), RolesRecord)

    End Function

    Public Shared Function GetRecord(ByVal id As BaseClasses.Data.KeyValue, ByVal bMutable As Boolean) As RolesRecord

        Return CType(CmsPro.Business.RolesTable.Instance.GetRecordData(id, bMutable), RolesRecord)

    End Function

#End Region

	
#Region "Convenience method to get key"

    ''' <summary>
    ''' Unlike the shared helpers, this works on the current instance. Both values are set through
    ''' SetString, including the numeric RoleID. Create runs before GetID, so the key returned is
    ''' that of the created record.
    ''' </summary>
    Public Overloads Function NewRecord(ByVal RoleIDValue As String, ByVal RoleValue As String) As BaseClasses.Data.KeyValue

        Dim rec As BaseClasses.IPrimaryKeyRecord = CType(CreateRecord(), IPrimaryKeyRecord)

        rec.SetString(RoleIDValue, RoleIDColumn)
        rec.SetString(RoleValue, RoleColumn)

        rec.Create()

        Return rec.GetID
    End Function

    Public Shared Sub DeleteRecord(ByVal kv As BaseClasses.Data.KeyValue)

        RolesTable.Instance.DeleteOneRecord(kv)
    End Sub

    ''' <summary>
    ''' Existence is judged only by whether the lookup throws. A database error from GetRecord is
    ''' passed on to the caller; any other exception gives False.
    ''' </summary>
    Public Shared Overloads Function DoesRecordExist(ByVal kv As BaseClasses.Data.KeyValue) As Boolean

        Dim rtn As Boolean = True

        Try

            Dim t As RolesRecord = GetRecord(kv, False)

        Catch e As System.Data.Common.DbException

            Throw

        Catch e As Exception

            rtn = False

        End Try

        return rtn

    End Function

    ''' <summary>
    ''' Returns a list of primary key columns for this table
    ''' </summary>
    ''' <returns>A list of primary key columns for this table</returns>
    ''' <remarks></remarks>

    Public Shared Function GetPrimaryKeyColumns() As BaseClasses.Data.ColumnList

        ' Returns Nothing rather than an empty list when the table defines no primary key.
        If RolesTable.Instance.TableDefinition.PrimaryKey IsNot Nothing Then
            Return RolesTable.Instance.TableDefinition.PrimaryKey.Columns
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Turns a key object into a KeyValue, or returns Nothing when the table has no primary key.
    ''' For a composite key given as an array, element i goes to the i-th primary key column. With
    ''' key columns A and B and key {"3", "7"}, A gets "3" and B gets "7". Any other key is cast to
    ''' String and parsed.
    ''' </summary>
    Public Shared Function GetKeyValue(key As Object) As BaseClasses.Data.KeyValue

        Dim kv as BaseClasses.Data.KeyValue = Nothing

        If RolesTable.Instance.TableDefinition.PrimaryKey IsNot Nothing Then

            Dim isCompositeKey As Boolean = false
            isCompositeKey = RolesTable.Instance.TableDefinition.PrimaryKey.IsCompositeKey

            If isCompositeKey AndAlso key.GetType.IsArray Then

                kv = New BaseClasses.Data.KeyValue

                Dim parameterName As String = ""

                Dim arrayVal As Array = CType(key, Array)
                If Not IsNothing(arrayVal) Then
                    Dim arrLen as Integer = arrayVal.Length
                    Dim i As Integer = 0
                    For Each col As BaseClasses.Data.BaseColumn In RolesTable.Instance.TableDefinition.PrimaryKey.Columns
                        ' The array must hold at least one element per key column. A shorter array
                        ' makes GetValue throw once i runs past its end.
                        Dim val As String = CType(arrayVal.GetValue(i), String)
                        ' Joined tables name key elements by UniqueName; all other tables use
                        ' InternalName.
                        If RolesTable.Instance.TableDefinition.TableType = BaseClasses.Data.TableDefinition.TableTypes.Joined Then
                            kv.AddElement(col.UniqueName, val)
                        Else
                            kv.AddElement(col.InternalName, val)
                        End If
                        i = i + 1
                    Next
                End If
            Else
                kv = RolesTable.Instance.TableDefinition.PrimaryKey.ParseValue(CType(key, String))
            End If

        End If

        return kv

    End Function

#End Region

End Class
End Namespace
