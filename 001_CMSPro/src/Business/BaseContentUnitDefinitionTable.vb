' Configures a primary-key table for content unit definitions from an XML definition and offers
' typed column accessors and shared query helpers over it. The constructor runs Initialize.
' Initialize builds the table definition, sets the connection name and wires up a SQL adapter that
' gets the same connection and application names. The column properties pick columns by fixed
' position in the definition's column list. The shared helpers all forward to the object returned
' by ContentUnitDefinitionTable.Instance, and they turn a blank where string into a missing filter
' before querying, counting or exporting.
Option Strict On


Imports System.Reflection
Imports System.Collections
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider
Imports CMSPro.Data


Namespace Business

  <Serializable()> _
  Public Class BaseContentUnitDefinitionTable
    Inherits PrimaryKeyTable
      
    ''' <summary>
    ''' Protected, so only derived classes can construct it. VB runs instance field initializers
    ''' after MyBase.New() and before the rest of this body, so TableDefinitionString already holds
    ''' the XML when Initialize reads it.
    ''' </summary>
    Protected Sub New()
      MyBase.New()
      
      Initialize()
    End Sub 'New
    
    
    ''' <summary>
    ''' The order matters here. A fresh TableDefinition gets its class name before the XML fills it,
    ''' the connection name is read from the XML before the adapter receives it, and the adapter's
    ''' metadata is copied back into the definition last.
    ''' </summary>
    Protected Overridable Sub Initialize()	
      ' Read the table definition and the connection name from the XML definition
      Dim tableDefinition As XmlTableDefinition = new XmlTableDefinition(TableDefinitionString)
      ' Replaces any definition the base constructor may have left, so every column and key below
      ' comes from this XML string.
      Me.TableDefinition = new TableDefinition

      ' CreateQualifiedName joins the two parts as "CMSPro.Business.ContentUnitDefinitionTable,
      ' App_Code", an assembly-qualified type name.
      Me.TableDefinition.TableClassName = Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.ContentUnitDefinitionTable")
      tableDefinition.InitializeTableDefinition(Me.TableDefinition)	
      Me.ConnectionName = tableDefinition.GetConnectionName()

      Me.RecordClassName = Reflection.Assembly.CreateQualifiedName("App_Code", "CMSPro.Business.ContentUnitDefinitionRecord")

      ' Set the Application attribute
      Me.ApplicationName = "App_Code"
      
      ' Initialize the DataAdapter for this table
      DataAdapter = New CMSPro.Data.ContentUnitDefinitionSqlTable()
      ' This must follow the assignment of Me.ConnectionName above, or the adapter would be handed
      ' the value from before the XML was read.
      CType(DataAdapter, CMSPro.Data.ContentUnitDefinitionSqlTable).ConnectionName = ConnectionName
      CType(DataAdapter, CMSPro.Data.ContentUnitDefinitionSqlTable).ApplicationName = ApplicationName
      ' The definition's AdapterMetaData is the same object the adapter exposes, so the table and
      ' the adapter describe the data the same way.
      Me.TableDefinition.AdapterMetaData = DataAdapter.AdapterMetaData
    End Sub 'Initialize

    
    ''' <summary>
    ''' Each column property reads a fixed index in ColumnList, from 0 for this one to 6 for
    ''' StoryPageLocationColumn. The XML definition must list columns in that order, and CType
    ''' throws InvalidCastException if the column found there is of another type.
    ''' </summary>
    public ReadOnly Property ContentUnitDefinitionIDColumn() As NumberColumn
      Get
        Return CType(Me.TableDefinition.ColumnList(0), NumberColumn)
      End Get
    End Property
    
    
    ''' <summary>
    ''' Shared counterpart that lets callers name the column without holding a table object, by
    ''' going through ContentUnitDefinitionTable.Instance.
    ''' </summary>
    public Shared ReadOnly Property ContentUnitDefinitionID() As NumberColumn
      Get
        Return ContentUnitDefinitionTable.Instance.ContentUnitDefinitionIDColumn
      End Get
    End Property
    
    
    public ReadOnly Property ContentSectionColumn() As NumberColumn
      Get
        Return CType(Me.TableDefinition.ColumnList(1), NumberColumn)
      End Get
    End Property
    
    
    public Shared ReadOnly Property ContentSection() As NumberColumn
      Get
        Return ContentUnitDefinitionTable.Instance.ContentSectionColumn
      End Get
    End Property
    
    
    public ReadOnly Property ContentUnitDescriptionColumn() As StringColumn
      Get
        Return CType(Me.TableDefinition.ColumnList(2), StringColumn)
      End Get
    End Property
    
    
    public Shared ReadOnly Property ContentUnitDescription() As StringColumn
      Get
        Return ContentUnitDefinitionTable.Instance.ContentUnitDescriptionColumn
      End Get
    End Property
    
    
    public ReadOnly Property ContentUnitTypeColumn() As NumberColumn
      Get
        Return CType(Me.TableDefinition.ColumnList(3), NumberColumn)
      End Get
    End Property
    
    
    public Shared ReadOnly Property ContentUnitType() As NumberColumn
      Get
        Return ContentUnitDefinitionTable.Instance.ContentUnitTypeColumn
      End Get
    End Property
    
    
    public ReadOnly Property OrderByColumn() As NumberColumn
      Get
        Return CType(Me.TableDefinition.ColumnList(4), NumberColumn)
      End Get
    End Property
    
    
    public Shared ReadOnly Property OrderBy() As NumberColumn
      Get
        Return ContentUnitDefinitionTable.Instance.OrderByColumn
      End Get
    End Property
    
    
    public ReadOnly Property IndexPageLocationColumn() As StringColumn
      Get
        Return CType(Me.TableDefinition.ColumnList(5), StringColumn)
      End Get
    End Property
    
    
    public Shared ReadOnly Property IndexPageLocation() As StringColumn
      Get
        Return ContentUnitDefinitionTable.Instance.IndexPageLocationColumn
      End Get
    End Property
    
    
    public ReadOnly Property StoryPageLocationColumn() As StringColumn
      Get
        Return CType(Me.TableDefinition.ColumnList(6), StringColumn)
      End Get
    End Property
    
    
    public Shared ReadOnly Property StoryPageLocation() As StringColumn
      Get
        Return ContentUnitDefinitionTable.Instance.StoryPageLocationColumn
      End Get
    End Property
    

    #Region "Utility Functions"
    
    ''' <summary>
    ''' Convenience overloads fill in the first page (MIN_PAGE_NUMBER) and the largest batch
    ''' (MAX_BATCH_SIZE), which amounts to requesting all matching rows.
    ''' </summary>
    Public Shared Shadows Function GetRecords(ByVal where As String) As ContentUnitDefinitionRecord()
      Return GetRecords(where, Nothing, BaseTable.MIN_PAGE_NUMBER, BaseTable.MAX_BATCH_SIZE)
    End Function

    Public Shared Shadows Function GetRecords(ByVal where As String, ByVal orderBy As BaseClasses.Data.OrderBy) As ContentUnitDefinitionRecord()
      Return GetRecords(where, orderBy, BaseTable.MIN_PAGE_NUMBER, BaseTable.MAX_BATCH_SIZE)
    End Function
    
    ''' <summary>
    ''' A where of Nothing, "" or only spaces (for example "   ", which trims to "") leaves qFilter
    ''' as Nothing, so GetRecordList runs without a filter. The ArrayList is then copied into a
    ''' typed array, and ToArray throws if any element is not a ContentUnitDefinitionRecord.
    ''' </summary>
    Public Shared Shadows Function GetRecords(ByVal where As String, ByVal orderBy As BaseClasses.Data.OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As ContentUnitDefinitionRecord()
      Dim qFilter As BaseClasses.Data.SqlFilter = Nothing
      If where IsNot Nothing AndAlso where.Trim <> "" Then
        qFilter = New BaseClasses.Data.SqlFilter(where)
      End If
      
      Dim recList As ArrayList = ContentUnitDefinitionTable.Instance.GetRecordList(qFilter, orderBy, pageIndex, pageSize)
      return CType(recList.ToArray(GetType(ContentUnitDefinitionRecord)), ContentUnitDefinitionRecord())
    End Function
        
    ''' <summary>
    ''' Calls where.GetFilter() directly, so a Nothing WhereClause raises NullReferenceException
    ''' instead of meaning "no filter" as a blank string does.
    ''' </summary>
    Public Shared Shadows Function GetRecords(ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As ContentUnitDefinitionRecord()
      Dim recList As ArrayList = ContentUnitDefinitionTable.Instance.GetRecordList(where.GetFilter(), orderBy, pageIndex, pageSize)
      return CType(recList.ToArray(GetType(ContentUnitDefinitionRecord)), ContentUnitDefinitionRecord())
    End Function

    ''' <summary>
    ''' Same blank-string rule as GetRecords. No ordering is passed because only a count is needed,
    ''' and the result is converted to Integer.
    ''' </summary>
    Public Shared Shadows Function GetRecordCount(ByVal where As String) As Integer 
      Dim qFilter As BaseClasses.Data.SqlFilter = Nothing
      If where IsNot Nothing AndAlso where.Trim <> "" Then
        qFilter = New BaseClasses.Data.SqlFilter(where)
      End If
      
      Return CType(ContentUnitDefinitionTable.Instance.GetRecordListCount(qFilter, Nothing), Integer)
    End Function
    
    Public Shared Shadows Function GetRecordCount(ByVal where As WhereClause) As Integer 
      Return CType(ContentUnitDefinitionTable.Instance.GetRecordListCount(where.GetFilter(), Nothing), Integer)
    End Function

    ''' <summary>
    ''' A typed Nothing variable is used so the call binds to the (String, OrderBy) overload. A
    ''' literal Nothing could also match the (String, Boolean) GetRecord overload that loads by id.
    ''' </summary>
    Public Shared Shadows Function GetRecord(ByVal where As String) As ContentUnitDefinitionRecord
      Dim orderBy As BaseClasses.Data.OrderBy = Nothing
      return GetRecord(where, orderBy)
    End Function
    
    Public Shared Shadows Function GetRecord(ByVal where As String, ByVal orderBy As BaseClasses.Data.OrderBy) As ContentUnitDefinitionRecord
      Dim qFilter As BaseClasses.Data.SqlFilter = Nothing
      If where IsNot Nothing AndAlso where.Trim <> "" Then
        qFilter = New BaseClasses.Data.SqlFilter(where)
      End If
      
      ' Asks for the first page with MIN_BATCH_SIZE and keeps only element 0. When nothing
      ' matches, the list is empty and Nothing is returned instead of an exception.
      Dim recList As ArrayList = ContentUnitDefinitionTable.Instance.GetRecordList(qFilter, orderBy, BaseTable.MIN_PAGE_NUMBER, BaseTable.MIN_BATCH_SIZE)
      Dim theRec As ContentUnitDefinitionRecord = Nothing 
      If recList.Count > 0 Then
        theRec = CType(recList(0), ContentUnitDefinitionRecord)
      End If
      Return theRec
    End Function
    
    ''' <summary>
    ''' Returns values of the single column col, limited to maxItems rows from the first page. The
    ''' WhereClause must not be Nothing because GetFilter is called on it.
    ''' </summary>
    Public Shared Function GetValues(ByVal col As BaseColumn, ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal maxItems As Integer) As String()
      Dim builder As BaseClasses.Data.SqlBuilderColumnSelection = new BaseClasses.Data.SqlBuilderColumnSelection(false, true)
      builder.AddColumn(col)
      Return ContentUnitDefinitionTable.Instance.GetColumnValues(builder, where.GetFilter(), orderBy, BaseTable.MIN_PAGE_NUMBER, maxItems)
    End Function
    
    
    ''' <summary>
    ''' Every GetDataTable overload first loads the full record array through the matching
    ''' GetRecords overload and then converts it with CreateDataTable, so all rows are held in
    ''' memory.
    ''' </summary>
    Public Shared Shadows Function GetDataTable(ByVal where As String) As System.Data.DataTable
      Dim recArray As ContentUnitDefinitionRecord() = GetRecords(where)
      Return ContentUnitDefinitionTable.Instance.CreateDataTable(recArray, Nothing)
    End Function

    Public Shared Shadows Function GetDataTable(ByVal where As String, ByVal orderBy As BaseClasses.Data.OrderBy) As System.Data.DataTable
      Dim recArray As ContentUnitDefinitionRecord() = GetRecords(where, orderBy)
      Return ContentUnitDefinitionTable.Instance.CreateDataTable(recArray, Nothing)
    End Function

    Public Shared Shadows Function GetDataTable(ByVal where As String, ByVal orderBy As BaseClasses.Data.OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As System.Data.DataTable
      Dim recArray As ContentUnitDefinitionRecord() = GetRecords(where, orderBy, pageIndex, pageSize)
      Return ContentUnitDefinitionTable.Instance.CreateDataTable(recArray, Nothing)
    End Function
    
    ''' <summary>
    ''' In VB a string compared with "= Nothing" is also True for "", so both Nothing and blank
    ''' input return early and no unfiltered delete is issued from here.
    ''' </summary>
    Public Shared Sub DeleteRecords(ByVal where As String)
      If where = Nothing OrElse where.Trim = "" Then
        Return
      End If
      
      ' The 'where' string is composed of just the where conditions.  Tables other
      ' than ContentUnitDefinition may be used in these conditions.
      ' Therefore the base SqlFilter class is used.
      Dim qFilter As BaseClasses.Data.SqlFilter = new BaseClasses.Data.SqlFilter(where)
      
      ContentUnitDefinitionTable.Instance.DeleteRecordList(qFilter)
    End Sub
    
    ''' <summary>
    ''' A blank where gives a Nothing filter, so ExportRecordData receives no restriction.
    ''' </summary>
    Public Shared Shadows Function Export(ByVal where As String) As String 
      Dim qFilter As BaseClasses.Data.SqlFilter = Nothing
      If where IsNot Nothing AndAlso where.Trim <> "" Then
        qFilter = New BaseClasses.Data.SqlFilter(where)
      End If
      
      Return ContentUnitDefinitionTable.Instance.ExportRecordData(qFilter)
    End Function

    ''' <summary>
    ''' Unlike the WhereClause overload of GetRecords, this one accepts Nothing and then exports
    ''' without a filter.
    ''' </summary>
    Public Shared Shadows Function Export(ByVal where As WhereClause) As String 
      Dim qFilter As BaseClasses.Data.BaseFilter = Nothing
      If where IsNot Nothing Then
        qFilter = where.GetFilter
      End If
      
      Return ContentUnitDefinitionTable.Instance.ExportRecordData(qFilter)
    End Function

    ''' <summary>
    ''' Builds a column selection carrying a Sum operation on col. GetColumnStatistics returns the
    ''' aggregate as a string, and the paging arguments are passed through unchanged.
    ''' </summary>
    Public Shared Function GetSum(ByVal col As BaseColumn, ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String
      Dim builder As BaseClasses.Data.SqlBuilderColumnSelection = new BaseClasses.Data.SqlBuilderColumnSelection(false, false)
      builder.AddColumn(col, BaseClasses.Data.SqlBuilderColumnOperation.OperationType.Sum)
      return ContentUnitDefinitionTable.Instance.GetColumnStatistics(builder, where.GetFilter, orderBy, pageIndex, pageSize)
    End Function

    ''' <summary>
    ''' Same shape as GetSum but with a Count operation on col.
    ''' </summary>
    Public Shared Function GetCount(ByVal col As BaseColumn, ByVal where As WhereClause, ByVal orderBy As OrderBy, ByVal pageIndex As Integer, ByVal pageSize As Integer) As String
      Dim builder As BaseClasses.Data.SqlBuilderColumnSelection = new BaseClasses.Data.SqlBuilderColumnSelection(false, false)
      builder.AddColumn(col, BaseClasses.Data.SqlBuilderColumnOperation.OperationType.Count)
      return ContentUnitDefinitionTable.Instance.GetColumnStatistics(builder, where.GetFilter, orderBy, pageIndex, pageSize)
    End Function

    Public Shared Function GetColumns() As BaseColumn()
      return ContentUnitDefinitionTable.Instance.TableDefinition.Columns
    End Function
    
    Public Shared Function GetColumnList() As ColumnList
      return ContentUnitDefinitionTable.Instance.TableDefinition.ColumnList
    End Function
    
    Public Shared Function CreateNewRecord() As IRecord
      return ContentUnitDefinitionTable.Instance.CreateRecord()
    End Function
    
    Public Shared Function CreateNewRecord(ByVal tempId As String) As IRecord
      return ContentUnitDefinitionTable.Instance.CreateRecord(tempId)
    End Function

    ''' <summary>
    ''' An unknown column name yields True, so callers treat columns they cannot find as not
    ''' editable.
    ''' </summary>
    Public Shared Function isReadOnlyColumn(ByVal columnName As String) As Boolean
      Dim col As BaseColumn = GetColumn(columnName)
      If Not IsNothing(col) Then
        Return col.IsValuesReadOnly
      End If
      Return True
    End Function

    ''' <summary>
    ''' The lookup uses the column's unique name, not its internal name.
    ''' </summary>
    Public Shared Function GetColumn(ByVal uniqueColumnName As String) As BaseColumn
      Dim col As BaseColumn = ContentUnitDefinitionTable.Instance.TableDefinition.ColumnList.GetByUniqueName(uniqueColumnName)
      Return col
    End Function

    ' Retrieves a single record
    Public Shared Shadows Function GetRecord(ByVal id As String, ByVal bMutable As Boolean) As ContentUnitDefinitionRecord 
      ' bMutable is passed straight to GetRecordData. The cast throws if the returned record is
      ' not a ContentUnitDefinitionRecord.
      Return CType(ContentUnitDefinitionTable.Instance.GetRecordData(id, bMutable), ContentUnitDefinitionRecord)
    End Function

    ' Retrieves a single record
    Public Shared Shadows Function GetRecord(ByVal id As KeyValue, ByVal bMutable As Boolean) As ContentUnitDefinitionRecord 
      Return CType(ContentUnitDefinitionTable.Instance.GetRecordData(id, bMutable), ContentUnitDefinitionRecord)
    End Function

    ''' <summary>
    ''' Instance method, unlike the shared helpers. Every value arrives as a string and is stored
    ''' through SetString on its column. The primary key column is not set here, Create persists the
    ''' record, and GetID returns the key the record holds afterwards.
    ''' </summary>
    Public Function NewRecord(ByVal ContentSectionValue As String, ByVal ContentUnitDescriptionValue As String, ByVal ContentUnitTypeValue As String, ByVal OrderByValue As String, ByVal IndexPageLocationValue As String, ByVal StoryPageLocationValue As String) As BaseClasses.Data.KeyValue
      Dim newRec As IPrimaryKeyRecord = CType(Me.CreateRecord(), IPrimaryKeyRecord)
      
      newRec.SetString(ContentSectionValue, ContentSectionColumn)
      newRec.SetString(ContentUnitDescriptionValue, ContentUnitDescriptionColumn)
      newRec.SetString(ContentUnitTypeValue, ContentUnitTypeColumn)
      newRec.SetString(OrderByValue, OrderByColumn)
      newRec.SetString(IndexPageLocationValue, IndexPageLocationColumn)
      newRec.SetString(StoryPageLocationValue, StoryPageLocationColumn)
      
      newRec.Create()
      
      Return newRec.GetID
      
    End Function
    
    ' Methods to delete a record.
    Public Shared Shadows Sub DeleteRecord(ByVal kv As KeyValue)
      ContentUnitDefinitionTable.Instance.DeleteOneRecord(kv)
    End Sub


    ''' <summary>
    ''' Existence is inferred from GetRecord throwing. A database error, such as a failed
    ''' connection, is passed on; any other exception yields False.
    ''' </summary>
    Public Shared Shadows Function DoesRecordExist(ByVal kv AS KeyValue) As Boolean
      Dim recordExists As Boolean = True

      ' The DbException clause has to come before the general Exception clause. Reversed,
      ' connection and SQL failures would be reported as a missing record.
      Try
        GetRecord(kv, false)
      Catch ex As System.Data.Common.DbException
        Throw
      Catch ex As Exception
        recordExists = False
      End Try

      return recordExists

    End Function

    ''' <summary>
    ''' Returns Nothing when the definition has no primary key, so callers must check before
    ''' enumerating.
    ''' </summary>
    Public Shared Function GetPrimaryKeyColumns() as ColumnList
    
      If not IsNothing(ContentUnitDefinitionTable.Instance.TableDefinition.PrimaryKey) Then
        Return CType(ContentUnitDefinitionTable.Instance.TableDefinition.PrimaryKey, BaseKey).Columns
      Else
        Return Nothing
      End If
      
    End Function


    ''' <summary>
    ''' There are three outcomes. Without a primary key the result is Nothing. With a composite key
    ''' and an array argument, a KeyValue is built element by element. In every other case the key
    ''' is cast to String and parsed with PrimaryKey.ParseValue, which means an array given for a
    ''' single-column key fails at that cast.
    ''' </summary>
    Public Shared Function GetKeyValue(ByVal key as Object) as KeyValue
    
      Dim kv As KeyValue = Nothing
      
      If not IsNothing(ContentUnitDefinitionTable.Instance.TableDefinition.PrimaryKey) Then
      
        Dim isValid as Boolean = False
        isValid = CType(ContentUnitDefinitionTable.Instance.TableDefinition.PrimaryKey, BaseKey).IsCompositeKey
        If isValid AndAlso key.GetType().IsArray Then
        
          kv = New KeyValue
          Dim keyStr As String = ""
          
          Dim parts As Array = CType(key, Array)
          
          If Not IsNothing(parts) Then
            Dim partsLength As Integer = parts.Length
            Dim partIndex As Integer = 0
            Dim theCompKey As BaseKey = CType(ContentUnitDefinitionTable.Instance.TableDefinition.PrimaryKey, BaseKey)
            
            ' Array positions pair with key columns in column order. With a two-column key and key
            ' {"5","7"}, the first column gets "5" and the second "7". An array shorter than the
            ' column count makes GetValue throw IndexOutOfRangeException.
            For Each col As BaseColumn In theCompKey.Columns
            
              Dim keyPart As String = CType(parts.GetValue(partIndex), String)
              ' Query-type tables name key elements by UniqueName, while other tables use
              ' InternalName, so that ParseValue-style lookups and record fetches match the same
              ' names.
              If ContentUnitDefinitionTable.Instance.TableDefinition.TableType = TableDefinition.TableTypes.Query Then
                kv.AddElement(col.UniqueName, keyPart)
              Else
                kv.AddElement(col.InternalName, keyPart)
              End If
              
              partIndex = partIndex + 1
              
            Next
          End If
          
          Return kv
          
        End If
      
        Return ContentUnitDefinitionTable.Instance.TableDefinition.PrimaryKey.ParseValue(CType(key, String))
        
      End If
      
      Return kv
      
    End Function


    #End Region

    #Region "Definition"
    ''' <summary>
    ''' Evaluated once per instance before the constructor body calls Initialize, which parses this
    ''' XML into the table definition.
    ''' </summary>
    Private ReadOnly TableDefinitionString As String = ContentUnitDefinitionDefinition.GetXMLString()
    #End Region

End Class
  
End Namespace
