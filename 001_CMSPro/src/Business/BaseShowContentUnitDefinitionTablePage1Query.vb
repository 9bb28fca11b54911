Imports System
Imports System.Collections
Imports System.configuration
Imports System.Data
Imports System.Data.SqlClient
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider
Imports CMSPro.Business
Imports CMSPro.Data

Namespace Business

''' <summary>
''' Virtual table that reads ContentUnitDefinition rows joined to ContentSections. Its column layout
''' comes from an XML definition, and the join comes from the inner filter built below.
''' </summary>
<Serializable()> _
Public Class BaseShowContentUnitDefinitionTablePage1Query
    Inherits BaseClasses.Data.VirtualTable

    Private ReadOnly TableDefinitionString As String
      
#Region "Constructor"

	''' <summary>
	''' Creates a new instance of the BaseShowContentUnitDefinitionTablePage1Query class.
	''' </summary>
    Protected Sub New()

		' The definition string has to be assigned before Initialize runs, because Initialize
		' parses it. Swapping these two lines would give the importer an empty field.
		TableDefinitionString = ShowContentUnitDefinitionTablePage1Definition.GetXMLString()
		Initialize()
	End Sub
	
	''' <summary>
	''' Does initialization work for the BaseShowContentUnitDefinitionTablePage1Query class.
	''' </summary>
	''' <remarks>This is called by the constructor.</remarks>
	Protected Overridable Sub Initialize()
	
		' The importer fills a fresh TableDefinition from the XML. The assignments after it then
		' set the class names, FROM table and adapter that the XML does not supply.
		Dim importer As New BaseClasses.Data.XmlTableDefinition(TableDefinitionString)
		Me.TableDefinition = New BaseClasses.Data.TableDefinition
		importer.InitializeTableDefinition(Me.TableDefinition)
		' Class names are qualified with the App_Code assembly so they can be resolved by name
		' when records are created.
		Me.TableDefinition.TableClassName = System.Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.ShowContentUnitDefinitionTablePage1Query")
		' ContentUnitDefinitionTable is the base FROM table. Its alias must stay
		' "ContentUnitDefinition" because the join filter and the column unique names such as
		' "ContentUnitDefinition.ContentSection" use that alias.
		Me.TableDefinition.VirtualFromClauseTable = BaseTable.CreateInstance("CMSPro.Business.ContentUnitDefinitionTable, App_Code").TableDefinition
		Me.TableDefinition.VirtualFromClauseTableAlias = "ContentUnitDefinition"
		Me.ConnectionName = importer.GetConnectionName()
		Me.RecordClassName = System.Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.ShowContentUnitDefinitionTablePage1Record")

		Me.DataAdapter = new CMSPro.Data.ShowContentUnitDefinitionTablePage1SqlQuery()
		DirectCast(Me.DataAdapter, CMSPro.Data.ShowContentUnitDefinitionTablePage1SqlQuery).ConnectionName = Me.ConnectionName
		' The adapter's metadata is attached to the table definition only after the adapter has
		' been created and given its connection.
		Me.TableDefinition.AdapterMetaData = DataAdapter.AdapterMetaData
	End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' The join filter is built lazily on first read. Assigning Nothing makes the next read rebuild
    ''' it. Assigning any other filter replaces the join condition.
    ''' </summary>
    Public Overrides Property InnerFilter() As BaseClasses.Data.BaseFilter
        Get
            If MyBase.InnerFilter Is Nothing Then
                MyBase.InnerFilter = CreateInnerFilter()
            End If
            Return MyBase.InnerFilter
        End Get
        Set(ByVal value As BaseClasses.Data.BaseFilter)
            MyBase.InnerFilter = value
        End Set
    End Property
	
	''' <summary>
	''' Creates the Filters for the ShowContentUnitDefinitionTablePage1Query class.
	''' </summary>
	Protected Overridable Function CreateInnerFilter() As BaseClasses.Data.BaseFilter
	
		' AND compound: every filter added here must hold for a row to be returned.
		Dim filter As BaseClasses.Data.CompoundFilter = New BaseClasses.Data.CompoundFilter(BaseClasses.Data.CompoundFilter.CompoundingOperators.[And], Nothing)
		Try
            ' Joins ContentUnitDefinition.ContentSection to ContentSections.ContentSectionID by
            ' equality. Both columns are looked up by unique name, so renaming either one in the
            ' XML definition makes this lookup fail.
            filter.AddFilter(New BaseClasses.Data.ColumnJoinFilter(BaseTable.CreateInstance("CMSPro.Business.ShowContentUnitDefinitionTablePage1Query, App_Code").TableDefinition.ColumnList.GetByUniqueName("ContentUnitDefinition.ContentSection"), New BaseClasses.Data.IdentifierAliasInfo("ContentUnitDefinition", Nothing), BaseTable.CreateInstance("CMSPro.Business.ShowContentUnitDefinitionTablePage1Query, App_Code").TableDefinition.ColumnList.GetByUniqueName("ContentSections.ContentSectionID"), New BaseClasses.Data.IdentifierAliasInfo("ContentSections", Nothing), BaseClasses.Data.BaseFilter.ComparisonOperator.EqualsTo, False))
		
		Catch ex As Exception
			' Any failure while building the join is rethrown with the filter text, and the
			' original message is appended.
			Throw New Exception("No valid filter expression was created for:" & Microsoft.VisualBasic.ControlChars.CrLf & Microsoft.VisualBasic.ControlChars.CrLf & "filter.AddFilter(New BaseClasses.Data.ColumnJoinFilter(BaseClasses.Data.BaseTable.CreateInstance(""CMSPro.Business.ShowContentUnitDefinitionTablePage1Query, App_Code"").TableDefinition.ColumnList.GetByUniqueName(""ContentUnitDefinition.ContentSection""), New BaseClasses.Data.IdentifierAliasInfo(""ContentUnitDefinition"", Nothing), BaseClasses.Data.BaseTable.CreateInstance(""CMSPro.Business.ShowContentUnitDefinitionTablePage1Query, App_Code"").TableDefinition.ColumnList.GetByUniqueName(""ContentSections.ContentSectionID""), New BaseClasses.Data.IdentifierAliasInfo(""ContentSections"", Nothing),  BaseClasses.Data.BaseFilter.ComparisonOperator.EqualsTo, False))" & Microsoft.VisualBasic.ControlChars.CrLf & Microsoft.VisualBasic.ControlChars.CrLf & "You may be using a custom function that returns Nothing." & Microsoft.VisualBasic.ControlChars.CrLf & Microsoft.VisualBasic.ControlChars.CrLf & ex.Message)
		
		End Try

		Return filter
	
	End Function
	
	''' <summary>
	''' Columns are taken by position (0 to 3). The order of these four properties must match the
	''' column order in the XML definition.
	''' </summary>
	Public ReadOnly Property ContentUnitDescription_ContentUnitDefinitionColumn() As BaseClasses.Data.StringColumn
		Get
			Return Me.TableDefinition.ColumnList(0)
		End Get
	End Property
                        
    ''' <summary>
    ''' The shared accessors read the column from Instance, so they always reflect the singleton's
    ''' table definition.
    ''' </summary>
    Public Shared ReadOnly Property ContentUnitDescription_ContentUnitDefinition() As BaseClasses.Data.StringColumn
		Get
			Return ShowContentUnitDefinitionTablePage1Query.Instance.ContentUnitDescription_ContentUnitDefinitionColumn
		End Get
	End Property

	Public ReadOnly Property ContentSection_ContentUnitDefinitionColumn() As BaseClasses.Data.NumberColumn
		Get
			Return Me.TableDefinition.ColumnList(1)
		End Get
	End Property
                        
    Public Shared ReadOnly Property ContentSection_ContentUnitDefinition() As BaseClasses.Data.NumberColumn
		Get
			Return ShowContentUnitDefinitionTablePage1Query.Instance.ContentSection_ContentUnitDefinitionColumn
		End Get
	End Property

	Public ReadOnly Property ContentUnitDefinitionID_ContentUnitDefinitionColumn() As BaseClasses.Data.NumberColumn
		Get
			Return Me.TableDefinition.ColumnList(2)
		End Get
	End Property
                        
    Public Shared ReadOnly Property ContentUnitDefinitionID_ContentUnitDefinition() As BaseClasses.Data.NumberColumn
		Get
			Return ShowContentUnitDefinitionTablePage1Query.Instance.ContentUnitDefinitionID_ContentUnitDefinitionColumn
		End Get
	End Property

	Public ReadOnly Property ContentSectionID_ContentSectionsColumn() As BaseClasses.Data.NumberColumn
		Get
			Return Me.TableDefinition.ColumnList(3)
		End Get
	End Property
                        
    Public Shared ReadOnly Property ContentSectionID_ContentSections() As BaseClasses.Data.NumberColumn
		Get
			Return ShowContentUnitDefinitionTablePage1Query.Instance.ContentSectionID_ContentSectionsColumn
		End Get
	End Property

#End Region

#Region "Convenience methods to get/set values of fields"

	''' <summary>
	''' This is a convenience method that returns the records that match the given where clause.
	''' </summary>
	''' <returns>Returns an array of ShowContentUnitDefinitionTablePage1Record objects.</returns>
    Public Overloads Shared Function GetRecords(ByVal where As String) As ShowContentUnitDefinitionTablePage1Record()
        ' First page at the maximum batch size, so this returns every match up to that batch
        ' limit.
        Return GetRecords(where, Nothing, BaseTable.MIN_PAGE_NUMBER, BaseTable.MAX_BATCH_SIZE)
    End Function

	''' <summary>
	''' This is a convenience method that returns the records that match the given where clause, in the given order.
	''' </summary>
	''' <returns>Returns an array of ShowContentUnitDefinitionTablePage1Record objects.</returns>
    Public Overloads Shared Function GetRecords(ByVal where As String, ByVal orderBy As BaseClasses.Data.OrderBy) As ShowContentUnitDefinitionTablePage1Record()
        Return GetRecords(where, orderBy, BaseTable.MIN_PAGE_NUMBER, BaseTable.MAX_BATCH_SIZE)
    End Function
	
	''' <summary>
	''' This is a convenience method that returns one page of the records that match the given where clause.
	''' </summary>
	''' <returns>Returns an array of ShowContentUnitDefinitionTablePage1Record objects.</returns>
    Public Overloads Shared Function GetRecords(ByVal where As String, ByVal orderBy As BaseClasses.Data.OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As ShowContentUnitDefinitionTablePage1Record()
	
		Dim qt As BaseClasses.Data.SqlFilter
		qt = Nothing
		' A where that is Nothing, empty or only whitespace leaves qt as Nothing, so no extra
		' condition is added.
		If Not where Is Nothing AndAlso (Not where.Trim       = "")  Then
			qt = New BaseClasses.Data.SqlFilter(where)
		End If
		
		Dim recList As ArrayList = ShowContentUnitDefinitionTablePage1Query.Instance.GetRecordList(qt, orderBy, pageIndex, pageSize)
		' The list is copied into a typed array. Every element must be a
		' ShowContentUnitDefinitionTablePage1Record, the record class set in Initialize.
		Return CType(recList.ToArray(GetType(ShowContentUnitDefinitionTablePage1Record)), ShowContentUnitDefinitionTablePage1Record())

	End Function

    ''' <summary>
    ''' where must not be Nothing here, because GetFilter is called on it directly. The same rule
    ''' applies to the other WhereClause overloads except Export.
    ''' </summary>
    Public Overloads Shared Function GetRecords(ByVal where As BaseClasses.Data.WhereClause, ByVal orderBy As BaseClasses.Data.OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As ShowContentUnitDefinitionTablePage1Record()
        Dim recList As ArrayList = ShowContentUnitDefinitionTablePage1Query.Instance.GetRecordList(where.GetFilter, orderBy, pageIndex, pageSize)
        Return CType(recList.ToArray(GetType(ShowContentUnitDefinitionTablePage1Record)), ShowContentUnitDefinitionTablePage1Record())
    End Function

    ' // Returns the number of records found in the database
    Public Shared Function GetRecordCount(ByVal where As String) As Integer

		Dim qt As BaseClasses.Data.SqlFilter
		qt = Nothing
		' Blank input is handled the same way as in GetRecords: no extra condition is added.
		If Not where Is Nothing AndAlso (Not where.Trim       = "")  Then
			qt = New BaseClasses.Data.SqlFilter(where)
		End If
		
		Return CType(ShowContentUnitDefinitionTablePage1Query.Instance.GetRecordListCount(qt, Nothing), Integer)

	End Function   
     
    ' // Returns the number of records found in the database
    Public Shared Function GetRecordCount(ByVal where As BaseClasses.Data.WhereClause) As Integer
        Return CType(ShowContentUnitDefinitionTablePage1Query.Instance.GetRecordListCount(where.GetFilter(), Nothing), Integer)
    End Function
                                                                                                           
    ' Gets a single record in the database.
    Public Overloads Shared Function GetRecord(ByVal where As String) As ShowContentUnitDefinitionTablePage1Record

        ' With no order given, the database decides which matching row comes first.
        Dim orderBy As BaseClasses.Data.OrderBy = Nothing
        Return GetRecord(where, orderBy)
		
	End Function
	    
	
	''' <summary>
	''' This is a convenience method that just returns an instance of ShowContentUnitDefinitionTablePage1Record that matches the given where clause.
	''' </summary>
    Public Overloads Shared Function GetRecord(ByVal where As String, ByVal orderBy As BaseClasses.Data.OrderBy) As ShowContentUnitDefinitionTablePage1Record

		Dim qt As BaseClasses.Data.SqlFilter
		qt = Nothing
		If Not where Is Nothing AndAlso (Not where.Trim       = "")  Then
			qt = New BaseClasses.Data.SqlFilter(where)
		End If

		' Only the first page at the minimum batch size is fetched. Without an orderBy, the row
		' returned is not predictable when several rows match.
		Dim recList As ArrayList = ShowContentUnitDefinitionTablePage1Query.Instance.GetRecordList(qt, orderBy, BaseTable.MIN_PAGE_NUMBER, BaseTable.MIN_BATCH_SIZE)
		
		' No match returns Nothing. The key-based GetRecord overloads behave differently.
		If recList.Count = 0 Then
			Return Nothing
		End If
		
		Return CType(recList(0), ShowContentUnitDefinitionTablePage1Record)
	End Function

	''' <summary>
	''' Gets a list of records from the database using the given values for the WHERE clause and ORDER BY clause.
	''' </summary>
	''' <param name="col">The column to return.</param>
	''' <param name="where">The filter for which columns to retrieve.</param>
	''' <param name="orderBy">The order in which to return the data.</param>
	''' <param name="maxItems">The max rows to return.</param>
	Public shared Overloads Function GetValues(col As BaseClasses.Data.BaseColumn, where as BaseClasses.Data.WhereClause, orderBy as BaseClasses.Data.OrderBy, maxItems as integer) as String ()

		Dim alist As BaseClasses.Data.SqlBuilderColumnSelection = new BaseClasses.Data.SqlBuilderColumnSelection(false, true)
		alist.AddColumn(col)
		
		' maxItems is used as the page size of the first page, which caps the number of values
		' returned.
		Return ShowContentUnitDefinitionTablePage1Query.Instance.GetColumnValues(alist, where.GetFilter, orderBy, BaseTable.MIN_PAGE_NUMBER, maxItems)
	End Function

	''' <summary>
	''' This is a convenience method that returns the records that match the given where clause as a DataTable.
	''' </summary>
	Public Shared Function GetDataTable(ByVal where As String) As DataTable
	
		
		' Built from GetRecords, so the same blank-where and paging defaults apply.
		Return CMSPro.Business.ShowContentUnitDefinitionTablePage1Query.Instance.CreateDataTable(CMSPro.Business.ShowContentUnitDefinitionTablePage1Query.GetRecords(where), Nothing)
		
	End Function
	
	''' <summary>
	''' This is a convenience method that returns the records that match the given where clause as a DataTable.
	''' </summary>
	Public Shared Function GetDataTable(ByVal where As String, ByVal orderBy As BaseClasses.Data.OrderBy) As DataTable
	
		
		Return CMSPro.Business.ShowContentUnitDefinitionTablePage1Query.Instance.CreateDataTable(CMSPro.Business.ShowContentUnitDefinitionTablePage1Query.GetRecords(where, orderBy), Nothing)
		
	End Function
	
	''' <summary>
	''' This is a convenience method that returns one page of the records that match the given where clause as a DataTable.
	''' </summary>
	Public Shared Function GetDataTable(ByVal where As String, ByVal orderBy As BaseClasses.Data.OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As DataTable
	
		
		Return CMSPro.Business.ShowContentUnitDefinitionTablePage1Query.Instance.CreateDataTable(CMSPro.Business.ShowContentUnitDefinitionTablePage1Query.GetRecords(where, orderBy, pageIndex, pageSize), Nothing)
	
	End Function
	
	''' <summary>
	''' This is a convenience method that deletes the rows from the table ShowContentUnitDefinitionTablePage1Query
	''' that match the given where clause.
	''' </summary>
	Public Shared Sub DeleteRecords(ByVal where As String)

		' For a String, "= Nothing" is also true for "". Empty or whitespace-only input therefore
		' returns without deleting, so a blank condition never deletes every row.
		If where = Nothing OrElse (where.Trim       = "")  Then
			Return
		End If
		Dim filter As BaseClasses.Data.SqlFilter = New BaseClasses.Data.SqlFilter(where)
		
		ShowContentUnitDefinitionTablePage1Query.Instance.DeleteRecordList(filter)
		
	End Sub

	Public Shared Function Export(ByVal where As String) As String
		Dim qt As BaseClasses.Data.SqlFilter
		qt = Nothing
		' Unlike DeleteRecords, a blank where here gives a Nothing filter, and the export then
		' carries no extra condition.
		If Not where Is Nothing AndAlso (Not where.Trim       = "")  Then
			qt = New BaseClasses.Data.SqlFilter(where)
		End If

		Return CMSPro.Business.ShowContentUnitDefinitionTablePage1Query.Instance.ExportRecordData(qt)
	End Function

    Public Shared Function Export(ByVal where As BaseClasses.Data.WhereClause) As String
        Dim qt As BaseClasses.Data.BaseFilter = Nothing
        ' This is the only WhereClause overload that accepts Nothing.
        If Not where Is Nothing Then
            qt = where.GetFilter
        End If

        Return CMSPro.Business.ShowContentUnitDefinitionTablePage1Query.Instance.ExportRecordData(qt)
    End Function

#Region "Format "

	Public Shared Function GetSum(ByVal col As BaseClasses.Data.BaseColumn, ByVal where As BaseClasses.Data.WhereClause, ByVal orderBy As BaseClasses.Data.OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String
        Dim alist As BaseClasses.Data.SqlBuilderColumnSelection = New BaseClasses.Data.SqlBuilderColumnSelection(False, False)
        
		alist.AddColumn(col, BaseClasses.Data.SqlBuilderColumnOperation.OperationType.SUM)
		' The aggregate is returned as a String. pageIndex and pageSize are passed straight
		' through to the statistics query.
		Return ShowContentUnitDefinitionTablePage1Query.Instance.GetColumnStatistics(alist, where.GetFilter, orderBy, pageIndex, pageSize)
    End Function
	
	Public Shared Function GetCount(ByVal col As BaseClasses.Data.BaseColumn, ByVal where As BaseClasses.Data.WhereClause, ByVal orderBy As BaseClasses.Data.OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String
        Dim alist As BaseClasses.Data.SqlBuilderColumnSelection = New BaseClasses.Data.SqlBuilderColumnSelection(False, False)
        
		alist.AddColumn(col, BaseClasses.Data.SqlBuilderColumnOperation.OperationType.[COUNT])
		Return ShowContentUnitDefinitionTablePage1Query.Instance.GetColumnStatistics(alist, where.GetFilter, orderBy, pageIndex, pageSize)
    End Function
          
#End Region

#End Region

#Region "Convenience methods to get field names"

	''' <summary>
	''' This is a convenience method that provides direct access to all the 
	''' columns in the underlying database table.  The column name is one of those defined 
	''' in the auto generated subclass e.g.
	''' <see cref="ShowContentUnitDefinitionTablePage1Query.Columns">  </see>
	''' </summary>
	Public Shared Function GetColumns() As BaseClasses.Data.BaseColumn()
		Return ShowContentUnitDefinitionTablePage1Query.Instance.TableDefinition.Columns
	End Function	
	
    ''' <summary>
	''' This is a convenience method that provides direct access to all the 
	''' columns in the underlying database table.  The column name is one of those defined 
	''' in the auto generated subclass e.g.
	''' <see cref="ShowContentUnitDefinitionTablePage1Query.Columns">  </see>
	''' </summary>
    Public Shared Function GetColumnList() As BaseClasses.Data.ColumnList
        Return ShowContentUnitDefinitionTablePage1Query.Instance.TableDefinition.ColumnList
    End Function

#End Region

#Region "Convenience methods to create a new record"


	''' <summary>
	''' This is a convenience method that creates a new record in the table.
    ''' </summary>
	''' <returns>Returns the new record.</returns>
    Public Shared Function CreateNewRecord() As BaseClasses.IRecord

        Return ShowContentUnitDefinitionTablePage1Query.Instance.CreateRecord()

    End Function
        
    ''' <summary>
	''' This is a convenience method that creates a new record in the table.
    ''' </summary>
	''' <param name="tempId">The temporary Id to give to the record.</param>
	''' <returns>Returns the new record.</returns>
    Public Shared Function CreateNewRecord(ByVal tempId As String) As BaseClasses.IRecord

        Return ShowContentUnitDefinitionTablePage1Query.Instance.CreateRecord(tempId)

    End Function
#End Region

#Region "Column getter methods"
    ''' <summary>
    ''' Takes the column's unique name, for example "ContentSections.ContentSectionID".
    ''' </summary>
    Public Shared Function isReadOnlyColumn(ByVal columnName As String) As Boolean
        Dim column As BaseClasses.Data.BaseColumn = GetColumn(columnName)

        ' If the lookup returns Nothing, the column is reported as read-only rather than editable.
        If Not IsNothing(column) Then
            Return column.IsValuesReadOnly
        End If
        'column should never be null but if it is.  Let us be on the safe side and mark it read only.
        Return True
    End Function

    Public Shared Function GetColumn(ByVal uniqueColumnName As String) As BaseClasses.Data.BaseColumn
        Dim column As BaseClasses.Data.BaseColumn = ShowContentUnitDefinitionTablePage1Query.Instance.TableDefinition.ColumnList.GetByUniqueName(uniqueColumnName)

        Return column
    End Function
#End Region

#Region "Delete Records"

	''' <summary>
	''' Deletes the record associated with the KeyValue parameter.
	''' </summary>
	''' <remarks>Executing this method on a BaseClass instance will delete the corresponding record
	''' from the database.</remarks>
    Public Shared Sub DeleteRecord(ByVal kv As BaseClasses.Data.KeyValue)

		' Deletes by primary key through the singleton instance.
		ShowContentUnitDefinitionTablePage1Query.Instance.DeleteOneRecord(kv)

		
	End Sub

	''' <summary>
	''' Returns True if a record with the given key can be retrieved.
	''' </summary>
    Public Shared Function DoesRecordExist(ByVal kv As BaseClasses.Data.KeyValue) As Boolean
		' Only an exception from the fetch other than a database error, which is passed on,
		' makes this return False. Any record that is returned
		' counts as existing. The fetch is immutable (bMutable False).
		Dim result As Boolean = True
		Try
			GetRecord(kv, False)
			
		Catch ex As System.Data.Common.DbException
			Throw
		Catch 
			result = False
			
		End Try

        Return result

    End Function
#End Region

#Region "GetRecord - Get specific row that match the given keys"

	''' <summary>
	''' Gets an instance of the ShowContentUnitDefinitionTablePage1Record class that matches one with given primary key value.
	''' </summary>
	''' <remarks>This method always returns a ShowContentUnitDefinitionTablePage1Record instance. However, if no records had a matching
	''' primary key value, the record's <c>MarkedForDeletion</c> property is
	''' set to true.</remarks>
    Public Overloads Shared Function GetRecord(ByVal id As String, ByVal bMutable As Boolean) As ShowContentUnitDefinitionTablePage1Record

        ' bMutable is passed through and decides whether the returned record can be edited.
        Return CType(ShowContentUnitDefinitionTablePage1Query.Instance.GetRecordData(id, bMutable), ShowContentUnitDefinitionTablePage1Record)

    End Function
	
    ''' <summary>
    ''' Returns an instance of the ShowContentUnitDefinitionTablePage1Record class that matches one with given primary key value.
    ''' </summary>
    ''' <remarks>This method always returns a ShowContentUnitDefinitionTablePage1Record instance. However, if no records had a matching
    ''' primary key value, the record's <c>MarkedForDeletion</c> property is
    ''' set to true.</remarks>
    Public Overloads Shared Function GetRecord(ByVal id As BaseClasses.Data.KeyValue, ByVal bMutable As Boolean) As ShowContentUnitDefinitionTablePage1Record

        Return CType(ShowContentUnitDefinitionTablePage1Query.Instance.GetRecordData(id, bMutable), ShowContentUnitDefinitionTablePage1Record)

    End Function

#End Region

#Region "Get the primary key column(s)"
	''' <summary>
	''' Returns an array of Column instances that alias the underlying DBMS primary key(s).
	''' </summary>
	''' <returns>Returns an array of Column instances.</returns>
	''' <remarks>Use the Internal names of the primary key
	''' columns to select a primary key column from the returned array.</remarks>
	''' <example>
	''' <code>
	''' Dim dr As YourChoiceOfTable.ShowContentUnitDefinitionTablePage1Record = selectedRecord
	''' Dim keyVal As BaseClasses.KeyValue
	''' Dim pk As BaseClasses.Data.ColumnList
	''' pk = ShowContentUnitDefinitionTablePage1Query.GetPrimaryKeyColumns()
	'''
	''' keyVal = New BaseClasses.KeyValue()
	''' value = keyVal.GetColumnElementValue(pk("YourColumnName"))
	''' </code></example>
    Public Shared Function GetPrimaryKeyColumns() As BaseClasses.Data.ColumnList

        ' Returns Nothing when the table definition has no primary key, so callers must check
        ' before indexing the result.
        If Not ShowContentUnitDefinitionTablePage1Query.Instance.TableDefinition.PrimaryKey Is Nothing Then
			Return ShowContentUnitDefinitionTablePage1Query.Instance.TableDefinition.PrimaryKey.Columns
		Else
			Return Nothing
		End If
		
    End Function
#End Region

#Region "Get the mutable primary key value from an immutable key."
	''' <summary>
	''' Returns the KeyValue instance that has a value that matches the immutableKey parameter and can be 
	''' used in the methods in the derived class that expect a primary key. 
	''' </summary>
	''' <returns>Returns a KeyValue instance.</returns>
	''' <example>
	''' <code>
	''' Dim dr As YourChoiceOfTable.ShowContentUnitDefinitionTablePage1Record
	''' dr = CType(ShowContentUnitDefinitionTablePage1Query.GetRecord( theImmutableKey).GetBaseClassInstance(),YourChoiceOfTable.ShowContentUnitDefinitionTablePage1Record)
	''' 
	''' Dim kv As BaseClasses.Data.KeyValue = ShowContentUnitDefinitionTablePage1Query.GetKeyValue(dr)
	''' </code>
	''' </example>
    Public Shared Function GetKeyValue(ByVal key As Object) As BaseClasses.Data.KeyValue


        ' Stays Nothing when the table has no primary key.
        Dim kv As BaseClasses.Data.KeyValue = Nothing

        If Not ShowContentUnitDefinitionTablePage1Query.Instance.TableDefinition.PrimaryKey Is Nothing Then

            Dim isCompositeKey As Boolean = False
            isCompositeKey = ShowContentUnitDefinitionTablePage1Query.Instance.TableDefinition.PrimaryKey.IsCompositeKey


            ' Is this a combined key or simple unique key ?
            If isCompositeKey AndAlso key.GetType().IsArray Then

                kv = New BaseClasses.Data.KeyValue()

                Dim delimittedVal As String = ""

                Dim valueArray As Array = CType(key, Array)

                If Not IsNothing(valueArray) Then
                    Dim keyCount As Integer = valueArray.Length
                    Dim keyCol As BaseClasses.Data.BaseColumn
                    Dim pkColumnList As BaseClasses.Data.ColumnList
                    
                    pkColumnList = ShowContentUnitDefinitionTablePage1Query.Instance.TableDefinition.PrimaryKey.Columns
                    Dim i As Integer = 0
                    ' Array values are matched to primary key columns by position. For key columns
                    ' (A, B) and the array {"1", "2"}, A gets "1" and B gets "2". An array shorter
                    ' than the column list fails in GetValue, and extra elements are ignored.
                    For Each keyCol In pkColumnList
                        Dim aKey As String = CType(valueArray.GetValue(i), String)

						' Immutable tables key elements by the alias-qualified unique name. Other
						' tables key them by internal name.
						If ShowContentUnitDefinitionTablePage1Query.Instance.TableDefinition.TableType = BaseClasses.Data.TableDefinition.TableTypes.ImmutableTable then
							kv.AddElement(keyCol.UniqueName, aKey)
						Else
							kv.AddElement(keyCol.InternalName, aKey)
						End If

                        i = i + 1
                    Next
                End If
            Else

                kv = ShowContentUnitDefinitionTablePage1Query.Instance.TableDefinition.PrimaryKey.ParseValue(CType(key, String))
            End If
        End If

        Return kv

    End Function
#End Region
End Class

#Region "Helper Class"
	
''' <summary>
''' Represents the entity with a one-to-one relationship to the underlying DBMS table ContentUnitDefinition.
''' </summary>
''' <remarks>Each instance of the ContentUnitDefinitionTable class represents the entity with a one-to-one relationship to the underlying DBMS table ContentUnitDefinition.</remarks>
<Serializable()> _
 Public Class ContentUnitDefinitionTable
    Inherits BaseContentUnitDefinitionTable
    Implements System.Runtime.Serialization.ISerializable, BaseClasses.ISingleton

#Region "Singleton implementation"
    ''' <summary>
	''' A static instance that can be used to interface with the underlying DBMS table ContentUnitDefinition.
	''' </summary>
	''' <remarks>Use this instance to access members of the underlying DBMS table ContentUnitDefinition.</remarks>
    Public Shared ReadOnly Instance As ContentUnitDefinitionTable = New ContentUnitDefinitionTable()

    ''' <summary>
    ''' Serialization records the helper type instead of this object's state. Deserializing
    ''' therefore yields the shared instance rather than a second copy.
    ''' </summary>
    Protected Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.SetType(GetType(ContentUnitDefinitionTable.ContentUnitDefinitionTable_SerializationHelper))
    End Sub

    <Serializable()> _
    Private Class ContentUnitDefinitionTable_SerializationHelper
        Implements System.Runtime.Serialization.IObjectReference

        ''' <summary>
        ''' Every deserialized reference is resolved back to the one shared Instance.
        ''' </summary>
        Public Function GetRealObject(ByVal context As System.Runtime.Serialization.StreamingContext) As Object Implements System.Runtime.Serialization.IObjectReference.GetRealObject
            Return CMSPro.Business.ContentUnitDefinitionTable.Instance
        End Function
    End Class
#End Region

#Region "Constructor"
		
	''' <summary>
	''' Initializes a new instance of the Table.
	''' </summary>
	''' <remarks>Don't call this classes constructor directly.</remarks>
	Private Sub New()
		' The constructor is private, so Instance is the only object of this class created in
		' code.
		MyBase.New
	End Sub

	
#End Region

End Class

#End Region

End Namespace
