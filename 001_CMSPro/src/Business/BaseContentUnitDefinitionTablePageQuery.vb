' Defines a virtual table that joins ContentUnitDefinition rows to ContentSections rows where
' ContentSection equals ContentSectionID, and offers shared methods to fetch, count, aggregate,
' export and delete its records. The constructor stores an XML definition, and Initialize turns it
' into the table definition, FROM table and alias, connection name, record class and a SQL query
' adapter whose metadata is copied back into the definition. The join itself lives in the inner
' filter, which is built lazily on first read. Every shared member works through
' ContentUnitDefinitionTablePageQuery.Instance, so column positions, the join filter and the
' adapter all come from that one object's definition. String where clauses are wrapped in
' SqlFilter objects, and blank text means no filter is passed.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections

Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider

Imports CMSPro.Data

Namespace Business

    ''' <summary>
    ''' The constructor is Protected, so instances can only be created from inside this class or a
    ''' type derived from it.
    ''' </summary>
    <Serializable()> _
    Public Class BaseContentUnitDefinitionTablePageQuery
        Inherits BaseClasses.Data.VirtualTable

        ''' <summary>
        ''' XML text of the table definition, set once in the constructor; Initialize parses it, so
        ''' it must hold its value before Initialize runs.
        ''' </summary>
        Private ReadOnly TableDefinitionString As String

        ''' <summary>
        ''' The order matters: the string is assigned before calling the Overridable Initialize,
        ''' which reads TableDefinitionString and would otherwise parse Nothing.
        ''' </summary>
        Protected Sub New()
            ' Get the definition
            Me.TableDefinitionString = ContentUnitDefinitionTablePageDefinition.GetXMLString
            Me.Initialize

        End Sub

        ''' <summary>
        ''' Builds state in dependency order: the definition is filled from the XML before its class
        ''' names and FROM table are set, ConnectionName is set before it is copied to the adapter,
        ''' and the adapter must exist before its AdapterMetaData is stored in the definition.
        ''' </summary>
        Protected Overridable Sub Initialize()
            ' Get the definition
            Dim table As New BaseClasses.Data.XmlTableDefinition(TableDefinitionString)
            Me.TableDefinition = New BaseClasses.Data.TableDefinition
            table.InitializeTableDefinition(Me.TableDefinition)
            ' TableClassName and RecordClassName are assembly-qualified names in App_Code, so the
            ' query and record types can be created from these strings by name.
            Me.TableDefinition.TableClassName = System.Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.ContentUnitDefinitionTablePageQuery")

            ' The FROM source is ContentUnitDefinitionTable's definition under the alias
            ' ContentUnitDefinition, and the join filter refers to that same alias.
            Me.TableDefinition.VirtualFromClauseTable = BaseClasses.Data.BaseTable.CreateInstance("CMSPro.Business.ContentUnitDefinitionTable, App_Code").TableDefinition
            Me.TableDefinition.VirtualFromClauseTableAlias = "ContentUnitDefinition"

            ' The connection name comes from the XML definition and is then shared with the
            ' adapter below.
            Me.ConnectionName = table.GetConnectionName

            Me.RecordClassName = System.Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.ContentUnitDefinitionTablePageRecord")
            Me.DataAdapter = New CMSPro.Data.ContentUnitDefinitionTablePageSqlQuery()
            CType(Me.DataAdapter, CMSPro.Data.ContentUnitDefinitionTablePageSqlQuery).ConnectionName = Me.ConnectionName
            Me.TableDefinition.AdapterMetaData = Me.DataAdapter.AdapterMetaData

        End Sub

        ''' <summary>
        ''' On the first Get the join filter is created and cached in the base property; assigning
        ''' Nothing makes the next Get rebuild the default join, so the join cannot be dropped just
        ''' by setting Nothing.
        ''' </summary>
        Public Overrides Property InnerFilter() As BaseClasses.Data.BaseFilter
            Get
                If (MyBase.InnerFilter Is Nothing) Then
                    MyBase.InnerFilter = Me.CreateInnerFilter()
                End If
                Return MyBase.InnerFilter
            End Get
            Set(ByVal Value As BaseClasses.Data.BaseFilter)
                MyBase.InnerFilter = Value
            End Set
        End Property

        ''' <summary>
        ''' ANDs a single column join, ContentUnitDefinition.ContentSection EqualsTo
        ''' ContentSections.ContentSectionID, with each side tagged by its table alias; both columns
        ''' are looked up by unique name in the definition of a newly created
        ''' ContentUnitDefinitionTablePageQuery instance.
        ''' </summary>
        Protected Overridable Function CreateInnerFilter() As BaseClasses.Data.BaseFilter

            Dim filter As New BaseClasses.Data.CompoundFilter(BaseClasses.Data.CompoundFilter.CompoundingOperators.And_Operator, Nothing)
            Try
                filter.AddFilter(New BaseClasses.Data.ColumnJoinFilter(BaseClasses.Data.BaseTable.CreateInstance("CMSPro.Business.ContentUnitDefinitionTablePageQuery, App_Code").TableDefinition.ColumnList.GetByUniqueName("ContentUnitDefinition.ContentSection"), New BaseClasses.Data.IdentifierAliasInfo("ContentUnitDefinition", Nothing), BaseClasses.Data.BaseTable.CreateInstance("CMSPro.Business.ContentUnitDefinitionTablePageQuery, App_Code").TableDefinition.ColumnList.GetByUniqueName("ContentSections.ContentSectionID"), New BaseClasses.Data.IdentifierAliasInfo("ContentSections", Nothing),  BaseClasses.Data.BaseFilter.ComparisonOperator.EqualsTo, False))
            Catch excep As System.Exception
                ' Any failure is rethrown as a plain Exception whose message quotes the filter
                ' expression and the original message; the original exception is not attached as
                ' InnerException.
                Throw New System.Exception("No valid filter expression was created for:" & vbCrLf & vbCrLf & "filter.AddFilter(New BaseClasses.Data.ColumnJoinFilter(BaseClasses.Data.BaseTable.CreateInstance(""CMSPro.Business.ContentUnitDefinitionTablePageQuery, App_Code"").TableDefinition.ColumnList.GetByUniqueName(""ContentUnitDefinition.ContentSection""), New BaseClasses.Data.IdentifierAliasInfo(""ContentUnitDefinition"", Nothing), BaseClasses.Data.BaseTable.CreateInstance(""CMSPro.Business.ContentUnitDefinitionTablePageQuery, App_Code"").TableDefinition.ColumnList.GetByUniqueName(""ContentSections.ContentSectionID""), New BaseClasses.Data.IdentifierAliasInfo(""ContentSections"", Nothing),  BaseClasses.Data.BaseFilter.ComparisonOperator.EqualsTo, False))" & vbCrLf & vbCrLf & "You may be using a custom function that returns Nothing." & vbCrLf & vbCrLf & excep.Message)
            End Try
            Return filter
        End Function

        ''' <summary>
        ''' The column accessors depend on fixed positions in ColumnList: 0 ContentUnitDescription,
        ''' 1 ContentSection, 2 ContentUnitDefinitionID, 3 ContentSectionID, so reordering the XML
        ''' definition changes what each one returns or makes the cast throw InvalidCastException.
        ''' </summary>
        Public ReadOnly Property ContentUnitDescription_ContentUnitDefinitionColumn() As BaseClasses.Data.StringColumn
            Get
                Return CType(Me.TableDefinition.ColumnList(0), BaseClasses.Data.StringColumn)
            End Get
        End Property

        ''' <summary>
        ''' The shared variants read the same column from
        ''' ContentUnitDefinitionTablePageQuery.Instance, for callers that hold no instance.
        ''' </summary>
        Public Shared ReadOnly Property ContentUnitDescription_ContentUnitDefinition() As BaseClasses.Data.StringColumn
            Get
                Return ContentUnitDefinitionTablePageQuery.Instance.ContentUnitDescription_ContentUnitDefinitionColumn
            End Get
        End Property

        Public ReadOnly Property ContentSection_ContentUnitDefinitionColumn() As BaseClasses.Data.NumberColumn
            Get
                Return CType(Me.TableDefinition.ColumnList(1), BaseClasses.Data.NumberColumn)
            End Get
        End Property

        Public Shared ReadOnly Property ContentSection_ContentUnitDefinition() As BaseClasses.Data.NumberColumn
            Get
                Return ContentUnitDefinitionTablePageQuery.Instance.ContentSection_ContentUnitDefinitionColumn
            End Get
        End Property

        Public ReadOnly Property ContentUnitDefinitionID_ContentUnitDefinitionColumn() As BaseClasses.Data.NumberColumn
            Get
                Return CType(Me.TableDefinition.ColumnList(2), BaseClasses.Data.NumberColumn)
            End Get
        End Property

        Public Shared ReadOnly Property ContentUnitDefinitionID_ContentUnitDefinition() As BaseClasses.Data.NumberColumn
            Get
                Return ContentUnitDefinitionTablePageQuery.Instance.ContentUnitDefinitionID_ContentUnitDefinitionColumn
            End Get
        End Property

        ''' <summary>
        ''' This is the only column exposed here from the ContentSections side of the join.
        ''' </summary>
        Public ReadOnly Property ContentSectionID_ContentSectionsColumn() As BaseClasses.Data.NumberColumn
            Get
                Return CType(Me.TableDefinition.ColumnList(3), BaseClasses.Data.NumberColumn)
            End Get
        End Property

        Public Shared ReadOnly Property ContentSectionID_ContentSections() As BaseClasses.Data.NumberColumn
            Get
                Return ContentUnitDefinitionTablePageQuery.Instance.ContentSectionID_ContentSectionsColumn
            End Get
        End Property

        ''' <summary>
        ''' Uses the first page (MIN_PAGE_NUMBER), MAX_BATCH_SIZE rows and no ordering.
        ''' </summary>
        Public Shared Function GetRecords(ByVal where As String) As ContentUnitDefinitionTablePageRecord()

            Return GetRecords(where, Nothing, MIN_PAGE_NUMBER, MAX_BATCH_SIZE)
        End Function

        Public Shared Function GetRecords(ByVal where As String, ByVal orderBy As OrderBy) As ContentUnitDefinitionTablePageRecord()

            Return GetRecords(where, orderBy, MIN_PAGE_NUMBER, MAX_BATCH_SIZE)
        End Function

        ''' <summary>
        ''' A Nothing, empty or whitespace-only where leaves the filter Nothing; otherwise the text
        ''' goes unchanged into a SqlFilter. ToArray(Type) turns the ArrayList into a typed array
        ''' and throws if any element is not a ContentUnitDefinitionTablePageRecord.
        ''' </summary>
        Public Shared Function GetRecords(ByVal where As String, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As ContentUnitDefinitionTablePageRecord()

            Dim whereClauseFilter As SqlFilter = Nothing
            If (where IsNot Nothing) AndAlso (where.Trim <> "") Then
                whereClauseFilter = New SqlFilter(where)
            End If

            Dim recordList As ArrayList = ContentUnitDefinitionTablePageQuery.Instance.GetRecordList(whereClauseFilter, orderBy, pageIndex, pageSize)
            Return CType(recordList.ToArray(GetType(ContentUnitDefinitionTablePageRecord)), ContentUnitDefinitionTablePageRecord())

        End Function

        ''' <summary>
        ''' Unlike the string overload, where must not be Nothing, because GetFilter is called on it
        ''' directly.
        ''' </summary>
        Public Shared Function GetRecords(ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As ContentUnitDefinitionTablePageRecord()

            Dim recordList As ArrayList = ContentUnitDefinitionTablePageQuery.Instance.GetRecordList(where.GetFilter, orderBy, pageIndex, pageSize)
            Return CType(recordList.ToArray(GetType(ContentUnitDefinitionTablePageRecord)), ContentUnitDefinitionTablePageRecord())

        End Function

        ''' <summary>
        ''' Blank where text is handled as in GetRecords, and Nothing is passed as the second
        ''' argument to GetRecordListCount.
        ''' </summary>
        Public Shared Function GetRecordCount(ByVal where As String) As Integer


            Dim whereClauseFilter As SqlFilter = Nothing
            If (where IsNot Nothing) AndAlso (where.Trim <> "") Then
                whereClauseFilter = New SqlFilter(where)
            End If

            Return CInt(ContentUnitDefinitionTablePageQuery.Instance.GetRecordListCount(whereClauseFilter, Nothing))
        End Function

        ''' <summary>
        ''' where must not be Nothing here, because GetFilter is called on it directly.
        ''' </summary>
        Public Shared Function GetRecordCount(ByVal where As WhereClause) As Integer

            Return CInt(ContentUnitDefinitionTablePageQuery.Instance.GetRecordListCount(where.GetFilter, Nothing))
        End Function

        ''' <summary>
        ''' Passing a typed Nothing OrderBy makes the call bind to GetRecord(String, OrderBy) rather
        ''' than GetRecord(String, Boolean).
        ''' </summary>
        Public Shared Function GetRecord(ByVal where As String) As ContentUnitDefinitionTablePageRecord

            Dim orderBy As OrderBy = Nothing
            Return GetRecord(where, orderBy)

        End Function

        ''' <summary>
        ''' Asks only for the first page of MIN_BATCH_SIZE rows and returns its first record, or
        ''' Nothing when nothing matches; without an orderBy, this code does not fix which matching
        ''' row comes first.
        ''' </summary>
        Public Shared Function GetRecord(ByVal where As String, ByVal orderBy As OrderBy) As ContentUnitDefinitionTablePageRecord

            Dim whereClauseFilter As SqlFilter = Nothing
            If (where IsNot Nothing) AndAlso (where.Trim <> "") Then
                whereClauseFilter = New SqlFilter(where)
            End If

            Dim recordList As ArrayList = ContentUnitDefinitionTablePageQuery.Instance.GetRecordList(whereClauseFilter, orderBy, MIN_PAGE_NUMBER, MIN_BATCH_SIZE)

            Dim record As ContentUnitDefinitionTablePageRecord = Nothing
            If recordList.Count > 0 Then
                record = CType(recordList(0), ContentUnitDefinitionTablePageRecord)
            End If

            Return record
        End Function

        ''' <summary>
        ''' Selects only col and returns up to maxItems of its values as strings from the first
        ''' page; where must not be Nothing.
        ''' </summary>
        Public Shared Function GetValues(ByVal col As BaseClasses.Data.BaseColumn, ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal maxItems As Integer) As String()

            'SELECT clause
            Dim selection As New BaseClasses.Data.SqlBuilderColumnSelection(False, True)
            selection.AddColumn(col)

            Return ContentUnitDefinitionTablePageQuery.Instance.GetColumnValues(selection, where.GetFilter, orderBy, MIN_PAGE_NUMBER, maxItems)
        End Function


        ''' <summary>
        ''' Loads records through GetRecords and then converts the array with CreateDataTable, so
        ''' this overload is also capped at MAX_BATCH_SIZE rows.
        ''' </summary>
        Public Shared Function GetDataTable(ByVal where As String) As System.Data.DataTable

            Dim recordList As ContentUnitDefinitionTablePageRecord() = GetRecords(where)
            Return ContentUnitDefinitionTablePageQuery.Instance.CreateDataTable(recordList, Nothing)
        End Function

        Public Shared Function GetDataTable(ByVal where As String, ByVal orderBy As OrderBy) As System.Data.DataTable

            Dim recordList As ContentUnitDefinitionTablePageRecord() = GetRecords(where, orderBy)
            Return ContentUnitDefinitionTablePageQuery.Instance.CreateDataTable(recordList, Nothing)

        End Function

        ''' <summary>
        ''' The page arguments are passed straight to GetRecords, so the DataTable holds only that
        ''' page.
        ''' </summary>
        Public Shared Function GetDataTable(ByVal where As String, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As System.Data.DataTable

            Dim recordList As ContentUnitDefinitionTablePageRecord() = GetRecords(where, orderBy, pageIndex, pageSize)
            Return ContentUnitDefinitionTablePageQuery.Instance.CreateDataTable(recordList, Nothing)

        End Function

        ''' <summary>
        ''' A Nothing or blank where returns without deleting anything, so an empty condition never
        ''' reaches DeleteRecordList. In VB, where = Nothing is also True for "", and the Trim check
        ''' adds whitespace-only text such as "  ".
        ''' </summary>
        Public Shared Sub DeleteRecords(ByVal where As String)

            If (where = Nothing) OrElse (where.Trim = "") Then
                Exit Sub
            End If

            Dim whereClauseFilter As SqlFilter = New SqlFilter(where)
            ContentUnitDefinitionTablePageQuery.Instance.DeleteRecordList(whereClauseFilter)

        End Sub

        ''' <summary>
        ''' Blank where text becomes a Nothing filter passed to ExportRecordData.
        ''' </summary>
        Public Shared Function Export(ByVal where As String) As String
            Dim whereClauseFilter As SqlFilter = Nothing
            If (Not where Is Nothing) AndAlso (where.Trim() <> "") Then
                whereClauseFilter = New SqlFilter(where)
            End If

            Return ContentUnitDefinitionTablePageQuery.Instance.ExportRecordData(whereClauseFilter)
        End Function

        ''' <summary>
        ''' Unlike GetRecords and GetRecordCount, this overload accepts a Nothing WhereClause and
        ''' passes a Nothing filter.
        ''' </summary>
        Public Shared Function Export(ByVal where As WhereClause) As String
            Dim whereClauseFilter As BaseClasses.Data.BaseFilter = Nothing
            If where IsNot Nothing Then
                whereClauseFilter = where.GetFilter
            End If

            Return ContentUnitDefinitionTablePageQuery.Instance.ExportRecordData(whereClauseFilter)
        End Function

        ''' <summary>
        ''' Adds col with a Sum operation and returns GetColumnStatistics' result as a String;
        ''' orderBy and the page arguments are passed along, and where must not be Nothing.
        ''' </summary>
        Public Shared Function GetSum(ByVal col As BaseClasses.Data.BaseColumn, ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String

            'SELECT clause
            Dim selection As New BaseClasses.Data.SqlBuilderColumnSelection(False, False)
            selection.AddColumn(col, BaseClasses.Data.SqlBuilderColumnOperation.OperationType.Sum)

            Dim sum As String = ContentUnitDefinitionTablePageQuery.Instance.GetColumnStatistics(selection, where.GetFilter, orderBy, pageIndex, pageSize)
            Return sum
        End Function

        ''' <summary>
        ''' Same as GetSum but with a Count operation; the count comes back as a String, which
        ''' callers must parse.
        ''' </summary>
        Public Shared Function GetCount(ByVal col As BaseClasses.Data.BaseColumn, ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String

            'SELECT clause
            Dim selection As New BaseClasses.Data.SqlBuilderColumnSelection(False, False)
            selection.AddColumn(col, BaseClasses.Data.SqlBuilderColumnOperation.OperationType.Count)

            Dim count As String = ContentUnitDefinitionTablePageQuery.Instance.GetColumnStatistics(selection, where.GetFilter, orderBy, pageIndex, pageSize)
            Return count
        End Function

        Public Shared Function GetColumns() As BaseColumn()
            Return ContentUnitDefinitionTablePageQuery.Instance.TableDefinition.Columns
        End Function

        Public Shared Function GetColumnList() As BaseClasses.Data.ColumnList
            Return ContentUnitDefinitionTablePageQuery.Instance.TableDefinition.ColumnList
        End Function

        Public Shared Function CreateNewRecord() As BaseClasses.IRecord
            Return ContentUnitDefinitionTablePageQuery.Instance.CreateRecord()
        End Function

        Public Shared Function CreateNewRecord(ByVal tempId As String) As BaseClasses.IRecord
            Return ContentUnitDefinitionTablePageQuery.Instance.CreateRecord(tempId)
        End Function

        ''' <summary>
        ''' An unknown column name returns True, so a name that is not found is treated as read-only
        ''' rather than editable.
        ''' </summary>
        Public Shared Function isReadOnlyColumn(ByVal columnName As String) As Boolean
            Dim col As BaseClasses.Data.BaseColumn = GetColumn(columnName)
            If Not IsNothing(col) Then
                Return col.IsValuesReadOnly
            End If
            Return True
        End Function

        ''' <summary>
        ''' Expects unique names in the form Alias.Column, such as
        ''' "ContentUnitDefinition.ContentSection", as used by the join filter.
        ''' </summary>
        Public Shared Function GetColumn(ByVal uniqueColumnName As String) As BaseClasses.Data.BaseColumn
            Dim col As BaseColumn = ContentUnitDefinitionTablePageQuery.Instance.TableDefinition.ColumnList.GetByUniqueName(uniqueColumnName)
            Return col
        End Function
        ''' <summary>
        ''' Deletes the single record identified by kv through the shared instance.
        ''' </summary>
        Public Shared Sub DeleteRecord(ByVal kv As BaseClasses.Data.KeyValue)
            ContentUnitDefinitionTablePageQuery.Instance.DeleteOneRecord(kv)
        End Sub

        ''' <summary>
        ''' A database error from GetRecord, such as a connection or query error, is passed on;
        ''' any other exception counts as "not found".
        ''' </summary>
        Public Shared Function DoesRecordExist(ByVal kv As BaseClasses.Data.KeyValue) As Boolean
            Dim success As Boolean = True
            Try
                ' Loads the record in non-mutable form and discards it; the result depends only on
                ' whether GetRecord throws, so a call that returns without an exception counts as
                ' found.
                GetRecord(kv, False)
            Catch ex As System.Data.Common.DbException
                Throw
            Catch
                success = False
            End Try
            Return success
        End Function
        ''' <summary>
        ''' Looks the record up by key text; bMutable is passed to GetRecordData unchanged, and the
        ''' result is cast to the record type.
        ''' </summary>
        Public Shared Function GetRecord(ByVal id As String, ByVal bMutable As Boolean) As ContentUnitDefinitionTablePageRecord

            Return CType(ContentUnitDefinitionTablePageQuery.Instance.GetRecordData(id, bMutable), ContentUnitDefinitionTablePageRecord)

        End Function
        ''' <summary>
        ''' Same as the string overload, but the key is already a KeyValue.
        ''' </summary>
        Public Shared Function GetRecord(ByVal id As KeyValue, ByVal bMutable As Boolean) As ContentUnitDefinitionTablePageRecord

            Return CType(ContentUnitDefinitionTablePageQuery.Instance.GetRecordData(id, bMutable), ContentUnitDefinitionTablePageRecord)

        End Function
        ''' <summary>
        ''' Returns Nothing when the definition has no primary key.
        ''' </summary>
        Public Shared Function GetPrimaryKeyColumns() As BaseClasses.Data.ColumnList
            If Not IsNothing(ContentUnitDefinitionTablePageQuery.Instance.TableDefinition.PrimaryKey) Then
                Return CType(ContentUnitDefinitionTablePageQuery.Instance.TableDefinition.PrimaryKey, BaseClasses.Data.BaseKey).Columns
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' For a composite key given as an array, element i is paired with primary key column i;
        ''' for example, with a two-column key and {"5", "7"}, the first column gets "5" and the
        ''' second "7". Every other input, including a composite key passed as one string, goes to
        ''' PrimaryKey.ParseValue after a cast to String. The result is Nothing when the table has
        ''' no primary key.
        ''' </summary>
        Public Shared Function GetKeyValue(ByVal key As Object) As BaseClasses.Data.KeyValue
            Dim pk As BaseClasses.Data.KeyValue = Nothing
            If Not IsNothing(ContentUnitDefinitionTablePageQuery.Instance.TableDefinition.PrimaryKey) Then
                Dim isCompositeKey As Boolean = False
                isCompositeKey = CType(ContentUnitDefinitionTablePageQuery.Instance.TableDefinition.PrimaryKey, BaseClasses.Data.BaseKey).IsCompositeKey
                If (isCompositeKey) AndAlso (key.GetType.IsArray) Then
                    pk = New BaseClasses.Data.KeyValue

                    Dim separators As String = ""

                    Dim keySections As Array = CType(key, Array)
                    If Not IsNothing(keySections) Then
                        Dim totalColumnCount As Integer = keySections.Length
                        Dim pkColumnList As BaseClasses.Data.ColumnList = CType(ContentUnitDefinitionTablePageQuery.Instance.TableDefinition.PrimaryKey, BaseKey).Columns
                        Dim colIndex As Integer = 0
                        For Each pkColumn As BaseClasses.Data.BaseColumn In pkColumnList
                            ' The array needs at least as many elements as there are key columns,
                            ' because a shorter array makes GetValue throw
                            ' IndexOutOfRangeException; extra elements are ignored.
                            Dim keySection As String = CType(keySections.GetValue(colIndex), String)
                            ' Elements are named by UniqueName when the table is a BaseView and by
                            ' InternalName otherwise.
                            If ContentUnitDefinitionTablePageQuery.Instance.TableDefinition.TableType = BaseClasses.Data.TableDefinition.TableTypes.BaseView Then
                                pk.AddElement(pkColumn.UniqueName, keySection)
                            Else
                                pk.AddElement(pkColumn.InternalName, keySection)
                            End If
                            colIndex += 1
                        Next
                    End If

                Else
                    pk = ContentUnitDefinitionTablePageQuery.Instance.TableDefinition.PrimaryKey.ParseValue(CType(key, String))
                End If
            End If
            Return pk
        End Function
    End Class
End Namespace
