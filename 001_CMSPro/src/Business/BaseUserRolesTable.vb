' Provides table-level access to the user roles table. The constructor loads an XML table
' definition, and Initialize wires it to a TableDefinition, a connection name and a
' UserRolesSqlTable adapter. Instance column properties index into the definition's column list.
' The shared convenience methods send every query, count, export, delete and key build through the
' UserRolesTable.Instance singleton. A string where clause becomes a SqlFilter, and a blank one
' means no filter, except in DeleteRecords, where a blank one means no delete. Through
' IUserRoleTable it also narrows record lists to one user when a user id is given.
Option Strict On
Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.Data
Imports System.Data.SqlClient
Imports System.Reflection

Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider

Imports CMSPro.Business


Namespace Business
	
''' <summary>
''' The generated superclass for the <see cref="UserRolesTable"></see> class.
''' </summary>
''' <remarks>
''' This class is not intended to be instantiated directly.  To obtain an instance of this class, 
''' use the methods of the <see cref="UserRolesTable"></see> class.
''' </remarks>
''' <seealso cref="UserRolesTable"></seealso>

<Serializable()> _
Public Class BaseUserRolesTable
	Inherits PrimaryKeyTable
	Implements IUserRoleTable

	''' <summary>
	''' Holds the XML table definition text. It is ReadOnly, so it can only be assigned in the
	''' constructor, and it must be assigned before Initialize parses it.
	''' </summary>
	Private ReadOnly TableDefinitionString As String

#Region "User Related Methods"
    ''' <summary>
    ''' Serves the IUserRoleTable contract. It finds the column through ColumnList.GetByNumber(1),
    ''' not through the list indexer that the column properties further down use.
    ''' </summary>
    Public ReadOnly Property UserIdColumn() As BaseColumn Implements IUserRoleTable.UserIdColumn
        Get
            Return Me.TableDefinition.ColumnList.GetByNumber(1)
        End Get
    End Property

    ''' <summary>
    ''' Any user id that is not Nothing narrows the caller's filter. The list is then fetched with
    ''' the same paging, and totalRows is passed back by reference from the underlying call.
    ''' </summary>
    Public Overloads Function GetRecordList(ByVal userId As String, ByVal filter As BaseFilter, ByVal orderBy As OrderBy, ByVal pageNumber As Integer, ByVal batchSize As Integer, Optional ByRef totalRows As Integer = Nothing) As System.Collections.ArrayList
        ' Only Nothing skips the user filter. An empty string is not Nothing, so it still adds a
        ' user-id filter, for the value "".
        If Not IsNothing(userId) Then
            ' CombineFilters joins the caller's filter and the user-id filter with AND, so a row
            ' must pass both.
            filter = BaseFilter.CombineFilters(CompoundFilter.CompoundingOperators.And_Operator, filter, BaseFilter.CreateUserIdFilter(Me, userId))
        End If
        ' Casting to ITable selects the interface's five-argument GetRecordList rather than this
        ' overload, so the call does not come back here.
        Return CType(Me, ITable).GetRecordList(filter, orderBy, pageNumber, batchSize, totalRows)

    End Function
#End Region

#Region "User Role Related Methods"
    Public ReadOnly Property UserRoleColumn() As BaseColumn Implements IUserRoleTable.UserRoleColumn
        Get
            Return Me.TableDefinition.ColumnList.GetByNumber(2)
        End Get
    End Property

#End Region

#Region "Constructor"
	
		' Constructor
		Protected Sub New()
			' The definition string is set first because Initialize reads TableDefinitionString
			' straight away. An Initialize override runs inside this base constructor, before a
			' subclass constructor body has run.
			TableDefinitionString = UserRolesDefinition.GetXMLString()
			Initialize()
		End Sub
			
		Protected Overridable Sub Initialize()
		
			Dim xmlDef As XmlTableDefinition = New XmlTableDefinition(TableDefinitionString)
		
			Me.TableDefinition = New TableDefinition()
            ' CreateQualifiedName puts the type name before the assembly name, giving
            ' "CMSPro.Business.UserRolesTable, App_Code".
            Me.TableDefinition.TableClassName = System.Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.UserRolesTable")
			' This fills the new definition's columns and keys from the XML. The column indexes
			' used by the properties below depend on the column order it produces.
			xmlDef.InitializeTableDefinition(Me.TableDefinition)
			' The connection name has to be read here, before the adapter is created, because it
			' is copied onto the adapter a few lines below.
			Me.ConnectionName = xmlDef.GetConnectionName()
			
			Me.RecordClassName = System.Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.UserRolesRecord")
		

            Me.ApplicationName = "App_Code"

			Me.DataAdapter = new CMSPro.Data.UserRolesSqlTable()
			CType(Me.DataAdapter, CMSPro.Data.UserRolesSqlTable).ConnectionName = Me.ConnectionName
			CType(Me.DataAdapter, CMSPro.Data.UserRolesSqlTable).ApplicationName = Me.ApplicationName

			' This runs last so that the definition receives the metadata of the adapter that has
			' just been configured.
			Me.TableDefinition.AdapterMetaData = Me.DataAdapter.AdapterMetaData
					
		End Sub
		
#End Region    

#Region "Columns Collection"
		
		''' <summary>
		''' Columns are found by position 0 to 3, so these casts rely on the XML listing the columns
		''' in that order, each as a NumberColumn. The matching Shared properties return the same
		''' column objects from the singleton.
		''' </summary>
		Public ReadOnly Property UserRoleIDColumn() As NumberColumn
			Get
				Return CType(Me.TableDefinition.ColumnList(0), NumberColumn)
			End Get
		End Property
		Public Shared ReadOnly Property UserRoleID() As NumberColumn
			Get
				Return CType(UserRolesTable.Instance.UserRoleIDColumn, NumberColumn)
			End Get
		End Property
			
		Public ReadOnly Property UserId0Column() As NumberColumn
			Get
				Return CType(Me.TableDefinition.ColumnList(1), NumberColumn)
			End Get
		End Property
		Public Shared ReadOnly Property UserId0() As NumberColumn
			Get
				Return CType(UserRolesTable.Instance.UserId0Column, NumberColumn)
			End Get
		End Property
			
		Public ReadOnly Property RoleIDColumn() As NumberColumn
			Get
				Return CType(Me.TableDefinition.ColumnList(2), NumberColumn)
			End Get
		End Property
		Public Shared ReadOnly Property RoleID() As NumberColumn
			Get
				Return CType(UserRolesTable.Instance.RoleIDColumn, NumberColumn)
			End Get
		End Property
			
		Public ReadOnly Property ProjectIDColumn() As NumberColumn
			Get
				Return CType(Me.TableDefinition.ColumnList(3), NumberColumn)
			End Get
		End Property
		Public Shared ReadOnly Property ProjectID() As NumberColumn
			Get
				Return CType(UserRolesTable.Instance.ProjectIDColumn, NumberColumn)
			End Get
		End Property
			
#End Region

#Region "Shared Convenience Methods"

		''' <summary>
		''' Reads rows from page MIN_PAGE_NUMBER with MAX_BATCH_SIZE rows per page. A Nothing or
		''' blank where applies no filter.
		''' </summary>
		Public Shared Function GetRecords(ByVal where As String) As UserRolesRecord()   
			Return GetRecords(where, Nothing, MIN_PAGE_NUMBER, MAX_BATCH_SIZE)
		End Function
		
		Public Shared Function GetRecords(ByVal where As String, ByVal orderBy As OrderBy) As UserRolesRecord()   
			Return GetRecords(where, orderBy, MIN_PAGE_NUMBER, MAX_BATCH_SIZE)
		End Function

		Public Shared Function GetRecords(ByVal where As String, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As UserRolesRecord()	
			Dim whr As SqlFilter = Nothing
			' A where of "   " trims to "", so whr stays Nothing and no SqlFilter is built.
			If Not where Is Nothing AndAlso where.Trim() <> "" Then
				whr = New SqlFilter(where)
			End If
			Dim recList As ArrayList = UserRolesTable.Instance.GetRecordList(whr, orderBy, pageIndex, pageSize)
			' ArrayList.ToArray(Type) throws InvalidCastException if any element is not a
			' UserRolesRecord.
			Return CType(recList.ToArray(GetType(CMSPro.Business.UserRolesRecord)), CMSPro.Business.UserRolesRecord())			
		End Function

		''' <summary>
		''' This overload calls where.GetFilter() directly, so where must not be Nothing.
		''' </summary>
		Public Shared Function GetRecords(ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As UserRolesRecord()	
			Dim recList As ArrayList = UserRolesTable.Instance.GetRecordList(where.GetFilter(), orderBy, pageIndex, pageSize)
			Return CType(recList.ToArray(GetType(CMSPro.Business.UserRolesRecord)), CMSPro.Business.UserRolesRecord())			
		End Function

		Public Shared Function GetRecordCount(ByVal where As String) As Integer   
			Dim whr As SqlFilter = Nothing
			If Not where Is Nothing AndAlso where.Trim() <> "" Then
				whr = New SqlFilter(where)
			End If
			' The count is converted to Integer with CType. Unlike GetRecordList, this call gets
			' no paging.
			Return CType(UserRolesTable.Instance.GetRecordListCount(whr, Nothing), Integer)
		End Function
		
		Public Shared Function GetRecordCount(ByVal where As WhereClause) As Integer   
			Return CType(UserRolesTable.Instance.GetRecordListCount(where.GetFilter(), Nothing), Integer)
		End Function
		
		Public Shared Function GetRecord(ByVal where As String) As UserRolesRecord
			Dim orderBy As OrderBy = Nothing
			Return GetRecord(where, orderBy)
		End Function
		
		''' <summary>
		''' Reads a single page of MIN_BATCH_SIZE rows and returns its first record. The orderBy
		''' decides which matching row comes first, and Nothing is returned when no row matches.
		''' </summary>
		Public Shared Function GetRecord(ByVal where As String, ByVal orderBy As OrderBy) As UserRolesRecord
			Dim whr As SqlFilter = Nothing
			If Not where Is Nothing AndAlso where.Trim() <> "" Then
				whr = New SqlFilter(where)
			End If
			Dim recList As ArrayList = UserRolesTable.Instance.GetRecordList(whr, orderBy, MIN_PAGE_NUMBER, MIN_BATCH_SIZE)

			If recList.Count > 0 Then
				Return CType(recList(0), UserRolesRecord)
			End If
			
			Return Nothing
		End Function

		''' <summary>
		''' Selects just the one column and returns its values as strings, reading at most maxItems
		''' of them from the first page. where must not be Nothing.
		''' </summary>
		Public Shared Function GetValues(ByVal col As BaseColumn, ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal maxItems As Integer) As String()
			Dim sel As SqlBuilderColumnSelection = New SqlBuilderColumnSelection(False, True)
			sel.AddColumn(col)
			Return CType(UserRolesTable.Instance.GetColumnValues(sel, where.GetFilter(), orderBy, MIN_PAGE_NUMBER, maxItems), String())
		End Function

		''' <summary>
		''' The three GetDataTable overloads load typed records through the matching GetRecords
		''' overload, then convert them with CreateDataTable.
		''' </summary>
		Public Shared Function GetDataTable(ByVal where As String) As DataTable
		
			Dim recs As UserRolesRecord() = GetRecords(where)
			Return UserRolesTable.Instance.CreateDataTable(recs, Nothing)

		End Function

		Public Shared Function GetDataTable(ByVal where As String, ByVal orderBy As OrderBy) As DataTable
		
			Dim recs As UserRolesRecord() = GetRecords(where, orderBy)
			Return UserRolesTable.Instance.CreateDataTable(recs, Nothing)

		End Function

		Public Shared Function GetDataTable(ByVal where As String, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As DataTable
		
			Dim recs As UserRolesRecord() = GetRecords(where, orderBy, pageIndex, pageSize)
			Return UserRolesTable.Instance.CreateDataTable(recs, Nothing)

		End Function
		
		Public Overloads Shared Sub DeleteRecords(ByVal where As String)
			' With a String, "= Nothing" is also True for "", and Trim() catches whitespace. So
			' "", "  " and Nothing all leave the table untouched.
			If where = Nothing OrElse where.Trim() = "" Then
				' without a filter no records are deleted
			Else
				Dim whr As SqlFilter = New SqlFilter(where)
				UserRolesTable.Instance.DeleteRecordList(whr)
			End If
		End Sub

		''' <summary>
		''' Unlike DeleteRecords, a blank where here is still exported; ExportRecordData is simply
		''' passed no filter.
		''' </summary>
		Public Overloads Shared Function Export(ByVal where As String) As String
			Dim whr As SqlFilter

			If where Is Nothing OrElse where.Trim() = "" Then
				whr = Nothing
			Else
				whr = New SqlFilter(where)


			End If
			
			Return UserRolesTable.Instance.ExportRecordData(whr)
		End Function

		Public Overloads Shared Function Export(ByVal where As WhereClause) As String

			Dim whereFilter As BaseFilter
			' This is the only WhereClause overload that tolerates Nothing; it turns it into a
			' Nothing filter.
			If where Is Nothing Then
				whereFilter = Nothing
			Else
				whereFilter = where.GetFilter()
			End If

			Return UserRolesTable.Instance.ExportRecordData(whereFilter)
		End Function

		''' <summary>
		''' Builds a selection that applies SUM to the column, then returns the statistic as a
		''' String. GetCount below does the same with COUNT.
		''' </summary>
		Public Shared Function GetSum(ByVal col As BaseColumn, ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String
			Dim sel As SqlBuilderColumnSelection = New SqlBuilderColumnSelection(False, False)
			sel.AddColumn(col, SqlBuilderColumnOperation.OperationType.Sum)
			Return (CType(UserRolesTable.Instance.GetColumnStatistics(sel, where.GetFilter(), orderBy, pageIndex, pageSize), String))
		End Function

		Public Shared Function GetCount(ByVal col As BaseColumn, ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String
			Dim sel As SqlBuilderColumnSelection = New SqlBuilderColumnSelection(False, False)
			sel.AddColumn(col, SqlBuilderColumnOperation.OperationType.Count)
			Return (CType(UserRolesTable.Instance.GetColumnStatistics(sel, where.GetFilter(), orderBy, pageIndex, pageSize), String))
		End Function

#End Region

#Region "Public members that return the Columns"
		Public Shared Function GetColumns() As BaseColumn()
			Return UserRolesTable.Instance.TableDefinition.Columns
		End Function

		Public Shared Function GetColumnList() As ColumnList
			Return UserRolesTable.Instance.TableDefinition.ColumnList
		End Function
#End Region

#Region "Convenience methods to work with Columns like a Record"	
		Public Shared Function CreateNewRecord() As IRecord
		
			Return UserRolesTable.Instance.CreateRecord()
		
		End Function
		Public Shared Function CreateNewRecord(ByVal tempId As String) As IRecord
		
			Return UserRolesTable.Instance.CreateRecord(tempId)
		
		End Function
	
#End Region
		
#Region "Utility Methods"
		
		''' <summary>
		''' Any column name that GetColumn cannot resolve counts as read-only. For example, a name
		''' that is not in the column list returns True.
		''' </summary>
		Public Shared Function isReadOnlyColumn(ByVal columnName as String) As Boolean
		
			Dim col As BaseColumn = GetColumn(columnName)
			If Not IsNothing(col) Then
			Return col.IsValuesReadOnly
			Else
			Return True
			End If
		
		End Function
			
		Public Shared Function GetColumn(ByVal uniqueColumnName As String) As BaseColumn
				
			Dim col As BaseColumn = UserRolesTable.Instance.TableDefinition.ColumnList.GetByUniqueName(uniqueColumnName) 
			Return col
					
		End Function
			
#End Region

#Region "GetRecord Methods"
	
		''' <summary>
		''' bMutable is passed unchanged to GetRecordData. The KeyValue overload below differs only
		''' in how the id is given.
		''' </summary>
		Public Shared Function GetRecord(ByVal id As String, ByVal bMutable As Boolean) As UserRolesRecord
			Return CType(UserRolesTable.Instance.GetRecordData(id, bMutable), UserRolesRecord)
		End Function
		
		Public Shared Function GetRecord(ByVal id As KeyValue, ByVal bMutable As Boolean) As UserRolesRecord
			Return CType(UserRolesTable.Instance.GetRecordData(id, bMutable), UserRolesRecord)
		End Function
		
#End Region	

#Region "Convenience method to create a New Record"
        ''' <summary>
        ''' An additional Add method.  Some parameters are not included in this function because 
        ''' the database is set to use Default values for those parameters.  If the values are 
        ''' Indexed, they are not in the parameter list.  You can always set all the values in 
        ''' the returned Record before you call Update().
        ''' </summary>
		Public Function NewRecord(ByVal UserId0Value As String, ByVal RoleIDValue As String, ByVal ProjectIDValue As String) As KeyValue
			
			' Values are set as strings on a fresh record, and Create() is called only after all
			' three are set. The key read afterwards is the one Create produced.
			Dim newRec As IPrimaryKeyRecord = CType(Me.CreateRecord(), IPrimaryKeyRecord)
			newRec.SetString(UserId0Value, Me.UserId0Column)
			newRec.SetString(RoleIDValue, Me.RoleIDColumn)
			newRec.SetString(ProjectIDValue, Me.ProjectIDColumn)
			newRec.Create()
			Return newRec.GetID()
		End Function
		
#End Region
	
#Region "Convenience Method to Delete a Record"
		Public Shared Sub DeleteRecord(ByVal kv As KeyValue)
			UserRolesTable.Instance.DeleteOneRecord(kv)	
		End Sub
#End Region			

#Region "Convenience method to check for record's existence"
        ''' <summary>
        ''' Retrieves a record and provides a boolean return value to indicate whether the record exists.
        ''' </summary>
        ''' <param name="kv">the primary key of the record as a KeyValue object.</param>
        ''' <returns>True if the record exists, false otherwise.</returns>
		Public Shared Function DoesRecordExist(ByVal kv As KeyValue) As Boolean

			' A database error from the lookup is passed on; any other exception counts as "does
			' not exist".
			Dim bRetval As Boolean = True

			' Only the exception decides the result. The record that is returned is not inspected,
			' so any lookup that finishes without throwing yields True.
			Try
				GetRecord(kv, False)
			Catch e As System.Data.Common.DbException
				Throw
			Catch e As Exception
				bRetval = False
			End Try

			Return bRetval

		End Function
#End Region


#Region "Public members that return a ColumnList or Table"
		''' <summary>
		''' Returns Nothing when the table definition has no primary key.
		''' </summary>
		Public Shared Function GetPrimaryKeyColumns() As ColumnList
			If Not IsNothing(UserRolesTable.Instance.TableDefinition.PrimaryKey) Then
				Return CType(UserRolesTable.Instance.TableDefinition.PrimaryKey, BaseKey).Columns
			Else
				Return Nothing
			End If
		End Function
#End Region

#Region "Convenience methods to generate KeyValue" 	
		Public Shared Function GetKeyValue(ByVal key As Object) As KeyValue
			Dim kv As KeyValue = Nothing

			If Not IsNothing(UserRolesTable.Instance.TableDefinition.PrimaryKey) Then
				Dim isCompositKey As Boolean = False
				isCompositKey = CType(UserRolesTable.Instance.TableDefinition.PrimaryKey, BaseKey).IsCompositeKey
				' The array path is taken only when the key is both composite and given as an
				' array. Anything else goes to ParseValue and must convert to String.
				If (isCompositKey AndAlso key.GetType().IsArray) Then
				
					kv = New KeyValue()
					Dim keyString As String = ""
					dim keyArray as system.array = CType(key, Array)

					If Not IsNothing(keyArray) Then
						Dim count As Integer = keyArray.Length
					
						Dim pkCols As ColumnList = CType(UserRolesTable.Instance.TableDefinition.PrimaryKey, BaseKey).Columns
					
						Dim i As Integer = 0
						' The i-th array element pairs with the i-th primary key column. An array
						' with fewer elements than key columns makes GetValue throw
						' IndexOutOfRangeException.
						For Each col As BaseColumn in pkCols
							Dim val As String = CType(keyArray.GetValue(i), String)					
						' A view uses each column's UniqueName as the element name, while a table
						' uses its InternalName.
						If UserRolesTable.Instance.TableDefinition.TableType = TableDefinition.TableTypes.View Then
							kv.AddElement(col.UniqueName, val)
						Else
							kv.AddElement(col.InternalName, val)
						End If
							i = i + 1
						Next col

					End If
				Else
					' WARNING: if this is a multi-column key (or if the primary key columns were constructed in a different order
					' than the user sees the columns) then this will NOT work
					kv = UserRolesTable.Instance.TableDefinition.PrimaryKey.ParseValue(CType(key, String))
				End If
			End If

			' kv is still Nothing when the table has no primary key.
			Return kv
		End Function
#End Region
	
End Class
	
End Namespace
